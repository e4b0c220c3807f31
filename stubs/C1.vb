' Stand-in for the third-party C1 ribbon library, which is not to be had here: a small working
' replacement of its status bar, a strip docked at the bottom of the form.
Imports System.ComponentModel

Namespace C1.Win.C1Ribbon

    ''' <summary>A status bar docked at the bottom of its form.</summary>
    Public Class C1StatusBar
        Inherits Control
        Implements ISupportInitialize

        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 22
            BackColor = SystemColors.Control
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.SunkenOuter)
            TextRenderer.DrawText(e.Graphics, Text, Font, Rectangle.Inflate(ClientRectangle, -4, 0), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        End Sub
    End Class

End Namespace
