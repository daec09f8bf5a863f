''' <summary>
''' One face of an XYZ surface: its screen corners, fill colour, caption and depth z, by which
''' the faces are sorted before drawing.
''' </summary>
Friend Class quad
    Public p0, p1, p2, p3 As PointF
    Public z As Single
    Public color As Color
    Public vc As ValueCaption
End Class

Friend Class tri
    Public p0, p1, p2 As PointF
    Public z As Single
    Public color As Color
    Public vc As ValueCaption
End Class
