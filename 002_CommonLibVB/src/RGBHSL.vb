''' <summary>
''' Conversions between RGB colours and hue, saturation and lightness (HSL).
''' </summary>
Public Class RGBHSL

    ''' <summary>
    ''' The colour with the same hue and saturation and the given lightness, from 0 (black) through
    ''' 0.5 (the pure colour) to 1 (white). Alpha is kept.
    ''' </summary>
    Public Shared Function SetBrightness(ByVal c As Color, ByVal brightness As Double) As Color
        Dim r As Double = c.R / 255, g As Double = c.G / 255, b As Double = c.B / 255
        Dim max As Double = Math.Max(r, Math.Max(g, b))
        Dim min As Double = Math.Min(r, Math.Min(g, b))
        Dim l As Double = Math.Max(0, Math.Min(1, brightness))
        Dim h As Double = 0, s As Double = 0

        If max <> min Then
            Dim d As Double = max - min
            Dim l_old As Double = (max + min) / 2
            s = If(l_old > 0.5, d / (2 - max - min), d / (max + min))
            If max = r Then
                h = (g - b) / d + If(g < b, 6, 0)
            ElseIf max = g Then
                h = (b - r) / d + 2
            Else
                h = (r - g) / d + 4
            End If
            h /= 6
        End If

        Dim q As Double = If(l < 0.5, l * (1 + s), l + s - l * s)
        Dim p As Double = 2 * l - q
        Return Color.FromArgb(c.A, _channel(p, q, h + 1 / 3), _channel(p, q, h), _channel(p, q, h - 1 / 3))
    End Function

    Private Shared Function _channel(ByVal p As Double, ByVal q As Double, ByVal t As Double) As Integer
        If t < 0 Then t += 1
        If t > 1 Then t -= 1
        Dim v As Double
        If t < 1 / 6 Then
            v = p + (q - p) * 6 * t
        ElseIf t < 1 / 2 Then
            v = q
        ElseIf t < 2 / 3 Then
            v = p + (q - p) * (2 / 3 - t) * 6
        Else
            v = p
        End If
        Return CInt(Math.Round(v * 255))
    End Function

End Class
