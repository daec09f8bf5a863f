''' <summary>
''' A horizontal line across the chart at a Y value, with an optional caption beside the Y axis.
''' </summary>
Public Structure YAXIS_INDICATORS
    Public Value As Double
    Public LineStyle As Pen
    Public Caption As String
    Public CaptionStyle As STYLECAPTION
    Public CaptionFont As Font
    Public CaptionColor As Color
    Public CaptionBackColor As Color
End Structure
