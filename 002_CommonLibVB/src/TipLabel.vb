' Draws a one-pixel dark gray border over the normal label painting, inset by one pixel so all
' four edges show.
Option Explicit On

Public Class TipLabel
    Inherits Label

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim r As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Using p As Pen = New Pen(Color.DarkGray, 1)
            e.Graphics.DrawRectangle(p, r)
        End Using
    End Sub

End Class
