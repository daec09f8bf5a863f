''' <summary>
''' A colour as hue (0 to 360), luminance and saturation (0 to 1), the HSL model.
''' </summary>
Public Class HsbColorUtil
    Public Hue As Double
    Public Luminance As Double
    Public Saturation As Double

    Public Sub New(ByVal hue As Double, ByVal luminance As Double, ByVal saturation As Double)
        Me.Hue = hue
        Me.Luminance = luminance
        Me.Saturation = saturation
    End Sub

    Public Sub New(ByVal c As Color)
        ' GetBrightness and GetSaturation return the HSL lightness and saturation (0 to 1) and
        ' GetHue returns degrees, so a Color converts here and back through the Color property.
        Me.New(c.GetHue(), c.GetBrightness(), c.GetSaturation())
    End Sub

    Public ReadOnly Property Color() As Color
        Get
            ' q is the highest channel value and p the lowest; for example, luminance 0.5 and
            ' saturation 1 give q = 1 and p = 0.
            Dim q As Double = If(Luminance < 0.5, Luminance * (1 + Saturation), Luminance + Saturation - Luminance * Saturation)
            Dim p As Double = 2 * Luminance - q
            Dim h As Double = (Hue Mod 360) / 360
            ' Red, green and blue read one ramp a third of a turn apart: hue 0 with q = 1 and p =
            ' 0 gives red t = 1/3 (q) and green t = 0 (p), and blue t = -1/3 wraps to 2/3 (p), so
            ' the result is (255, 0, 0).
            Return Color.FromArgb(m_Channel(p, q, h + 1 / 3), m_Channel(p, q, h), m_Channel(p, q, h - 1 / 3))
        End Get
    End Property

    Private Shared Function m_Channel(ByVal p As Double, ByVal q As Double, ByVal t As Double) As Integer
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
        ' Clamping to 0 to 1 keeps every channel inside FromArgb's 0 to 255.
        Return CInt(Math.Round(Math.Max(0, Math.Min(1, v)) * 255))
    End Function
End Class
