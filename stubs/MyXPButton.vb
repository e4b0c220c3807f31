' Stand-in for the maker's MyXPButton control library, which is not to be had here: a small working
' replacement. MyXPButton is a Button that keeps the colours, shape and style that the designers set and
' paints itself with a gradient from ButtonColorA to ButtonColorB, its image and its text.
Imports System.Drawing.Drawing2D

Namespace MyXPButton

    ''' <summary>The enums of the button's shape and style.</summary>
    Public Class emunType
        ''' <summary>Outline of the button.</summary>
        Public Enum BtnShape
            Rectangle = 0
        End Enum

        ''' <summary>Drawing style of the button.</summary>
        Public Enum XPStyle
            [Default] = 0
            Blue = 1
            OliveGreen = 2
            Silver = 3
            Standard = 4
            Normal = 5
            NoTheme = 6
            Flat = 7
            FlatBlue = 8
            FlatColor = 9
            FlatThin = 10
            Mac_Style = 11
            OfficeXP = 12
            OliveMode = 13
            Qat = 14
            Red = 15
            RedForcus = 16
            SilverMode = 17
            SilverOffice2007 = 18
            Style1 = 19
            Style3 = 20
            Sunken = 21
            UnSunken = 22
            VerWave = 23
            XPColor = 24
            XPStyleNoBorder = 25
            CheckButton = 26
        End Enum
    End Class

    ''' <summary>A Button drawn with a two-colour gradient, in the shape and style set.</summary>
    Public Class MyXPButton
        Inherits Button

        Private _colorA As Color = Color.White
        Private _colorB As Color = Color.FromArgb(236, 233, 216)
        Private _shape As emunType.BtnShape = emunType.BtnShape.Rectangle
        Private _style As emunType.XPStyle = emunType.XPStyle.Default
        Private _imageLocation As Point = Point.Empty

        ''' <summary>Top colour of the gradient.</summary>
        Public Property ButtonColorA() As Color
            Get
                Return _colorA
            End Get
            Set(ByVal value As Color)
                _colorA = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Bottom colour of the gradient.</summary>
        Public Property ButtonColorB() As Color
            Get
                Return _colorB
            End Get
            Set(ByVal value As Color)
                _colorB = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Outline of the button.</summary>
        Public Property BtnShape() As emunType.BtnShape
            Get
                Return _shape
            End Get
            Set(ByVal value As emunType.BtnShape)
                _shape = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Drawing style; the flat styles draw a thin border, NoTheme and XPStyleNoBorder none.</summary>
        Public Property BtnStyle() As emunType.XPStyle
            Get
                Return _style
            End Get
            Set(ByVal value As emunType.XPStyle)
                _style = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Where the image is drawn (Point.Empty places it by ImageAlign).</summary>
        Public Property AdjustImageLocation() As Point
            Get
                Return _imageLocation
            End Get
            Set(ByVal value As Point)
                _imageLocation = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' OnPaint is overridden without calling MyBase.OnPaint, so Paint event handlers never run
        ''' on this stub, unlike a plain Button, whose OnPaint raises Paint.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
            Dim g As Graphics = pevent.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            If Parent IsNot Nothing AndAlso BackColor = Color.Transparent Then
                InvokePaintBackground(Me, pevent)
            Else
                g.Clear(BackColor)
            End If
            Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)
            If rect.Width < 1 OrElse rect.Height < 1 Then Exit Sub
            Using path As New GraphicsPath()
                path.AddRectangle(rect)
                Using brush As New LinearGradientBrush(rect, _colorA, _colorB, LinearGradientMode.Vertical)
                    g.FillPath(brush, path)
                End Using
                If _style <> emunType.XPStyle.NoTheme AndAlso _style <> emunType.XPStyle.XPStyleNoBorder Then
                    Using pen As New Pen(If(Focused, SystemColors.Highlight, SystemColors.ControlDark))
                        g.DrawPath(pen, path)
                    End Using
                End If
            End Using
            If Image IsNot Nothing Then
                Dim imgPos As Point = _imageLocation
                If imgPos = Point.Empty Then imgPos = AlignedPosition(Image.Size, ImageAlign)
                If Enabled Then
                    g.DrawImage(Image, imgPos.X, imgPos.Y, Image.Width, Image.Height)
                Else
                    ControlPaint.DrawImageDisabled(g, Image, imgPos.X, imgPos.Y, BackColor)
                End If
            End If
            ' The text is always centred and word-wrapped, so TextAlign has no effect in this
            ' stub, unlike Button, which places its text by TextAlign.
            Dim flags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter
            TextRenderer.DrawText(g, Text, Font, Rectangle.Inflate(rect, -2, -2), If(Enabled, ForeColor, SystemColors.GrayText), flags)
        End Sub

        Private Function AlignedPosition(ByVal size As Size, ByVal align As ContentAlignment) As Point
            Dim x As Integer = (Width - size.Width) \ 2
            Dim y As Integer = (Height - size.Height) \ 2
            Select Case align
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    x = 4
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    x = Width - size.Width - 4
            End Select
            Select Case align
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    y = 4
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    y = Height - size.Height - 4
            End Select
            Return New Point(x, y)
        End Function
    End Class

End Namespace
