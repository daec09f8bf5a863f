' Draws onto a GDI+ Graphics and, while svgMode is on, first records a matching element in an SVG
' builder, so one rendering pass produces both the screen image and SVG markup, read back through
' the default svgText property. Prepare must run before any drawing: it sets the target Graphics,
' creates a fresh SVG of the given size and clears the stored transform. Rotate and translate
' calls keep the latest angle and offset, and only the DrawString overloads pass them on to the
' SVG object. MeasureString and Clear use the Graphics alone.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class CustomGraphics
    ''' <summary>
    ''' When False, the drawing methods never write to _svg and go straight to the Graphics.
    ''' </summary>
    Private _svgMode As Boolean = False
    Private _g As Graphics
    Private _svg As SVG
    ''' <summary>
    ''' Set only in svgMode by the rotate and translate methods. ResetTransform clears it in any
    ''' mode.
    ''' </summary>
    Private _transform As Boolean = False
    ''' <summary>
    ''' These hold the latest values, not a running total. TranslateTransform(10, 0) followed by
    ''' TranslateTransform(5, 0) leaves _dx = 5, while the Graphics has moved 15 in total.
    ''' </summary>
    Private _angle, _dx, _dy As Single
    Private _width, _height As Integer

    ''' <summary>
    ''' Replaces the SVG object, so any markup recorded before this call is discarded. svgMode keeps
    ''' its current value.
    ''' </summary>
    Public Sub Prepare(ByVal g As Graphics, ByVal width As Integer, ByVal height As Integer)
        Me._g = g
        Me._svg = New SVG(width, height)
        Me._transform = False
        Me._angle = 0.0F
        Me._dx = 0.0F
        Me._dy = 0.0F
        Me._width = width
        Me._height = height
    End Sub

    Public ReadOnly Property width As Integer
        Get
            Return Me._width
        End Get
    End Property

    Public ReadOnly Property height As Integer
        Get
            Return Me._height
        End Get
    End Property

    Public Property [Graphics]() As Graphics
        Get
            Return _g
        End Get
        Set(ByVal value As Graphics)
            _g = value
        End Set
    End Property

    Public Property [svgMode]() As Boolean
        Get
            Return _svgMode
        End Get
        Set(ByVal value As Boolean)
            _svgMode = value
        End Set
    End Property

    ''' <summary>
    ''' The argument is passed straight to GetXml, so in VB the markup can be read as obj(True) or
    ''' obj(False).
    ''' </summary>
    Default Public ReadOnly Property [svgText](ByVal scaleToFit As Boolean) As String
        Get
            Return _svg.GetXml(scaleToFit)
        End Get
    End Property

    Public Sub FillRectangle(ByVal brush As Brush, ByVal r As RectangleF)
        ' CInt rounds each edge to the nearest integer, with halves going to the even number,
        ' before the rectangle is rebuilt. For example, Left 2.5 and Right 10.6 become 2 and 11,
        ' giving a width of 9.
        FillRectangle(brush, Rectangle.FromLTRB(CInt(r.Left), CInt(r.Top), CInt(r.Right), CInt(r.Bottom)))
    End Sub

    Public Sub FillRectangle(ByVal brush As Brush, ByVal r As Rectangle)
        If _svgMode Then
            _svg.FillRectangle(Nothing, brush, r)
        End If
        _g.FillRectangle(brush, r)
    End Sub

    Public Sub DrawString(ByVal text As String, ByVal font As Font, ByVal brush As SolidBrush, ByVal x As Integer, ByVal y As Integer)
        ' A new default StringFormat is created on every call.
        DrawString(text, font, brush, x, y, New StringFormat())
    End Sub

    Public Sub DrawString(ByVal text As String, ByVal font As Font, ByVal brush As SolidBrush, ByVal rf As RectangleF, ByVal sf As StringFormat)
        If _svgMode Then
            ' The stored transform wraps only this text element and is reset afterwards, so later
            ' SVG elements are not rotated or shifted by it.
            If _transform Then
                _svg.TransformApply(_angle, _dx, _dy)
                _svg.DrawText(text, font, brush.Color, rf, sf)
                _svg.TransformReset()
            Else
                _svg.DrawText(text, font, brush.Color, rf, sf)
            End If
        End If
        _g.DrawString(text, font, brush, rf, sf)
    End Sub

    Public Sub DrawString(ByVal text As String, ByVal font As Font, ByVal brush As SolidBrush, ByVal x As Integer, ByVal y As Integer, ByVal sf As StringFormat)
        If _svgMode Then
            If _transform Then
                _svg.TransformApply(_angle, _dx, _dy)
                _svg.DrawText(text, font, brush.Color, x, y, sf)
                _svg.TransformReset()
            Else
                _svg.DrawText(text, font, brush.Color, x, y, sf)
            End If
        End If
        _g.DrawString(text, font, brush, x, y, sf)
    End Sub

    Public Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        If _svgMode Then
            ' The SVG receives rounded integer coordinates while the Graphics keeps the Single
            ' values, so the two outputs can differ by up to half a pixel.
            _svg.DrawLine(pen, CInt(x1), CInt(y1), CInt(x2), CInt(y2))
        End If
        _g.DrawLine(pen, x1, y1, x2, y2)
    End Sub

    Public Sub DrawLine(ByVal pen As Pen, ByVal p1 As PointF, ByVal p2 As PointF)
        If _svgMode Then
            _svg.DrawLine(pen, CInt(p1.X), CInt(p1.Y), CInt(p2.X), CInt(p2.Y))
        End If
        _g.DrawLine(pen, p1, p2)
    End Sub

    Public Sub DrawRectangle(ByVal pen As Pen, ByVal r As Rectangle)
        If _svgMode Then
            _svg.DrawRectangle(pen, r)
        End If
        _g.DrawRectangle(pen, r)
    End Sub

    Public Sub FillBlurredPath(ByVal brush As PathGradientBrush, ByVal path As GraphicsPath)
        If _svgMode Then
            ' In the SVG, the gradient path is represented by its bounding rectangle, rounded to
            ' integers and drawn blurred, not by the path shape itself.
            Dim bounds As RectangleF = path.GetBounds()
            _svg.DrawRectangleBlurred(brush, Rectangle.FromLTRB(CInt(bounds.Left), CInt(bounds.Top), CInt(bounds.Right), CInt(bounds.Bottom)))
        End If
        _g.FillPath(brush, path)
    End Sub

    Public Sub DrawPath(ByVal pen As Pen, ByVal path As GraphicsPath)
        If _svgMode Then
            _svg.DrawPath(pen, path)
        End If
        _g.DrawPath(pen, path)
    End Sub

    Public Sub FillPath(ByVal brush As Brush, ByVal path As GraphicsPath)
        If _svgMode Then
            _svg.FillPath(brush, path)
        End If
        _g.FillPath(brush, path)
    End Sub

    Public Sub FillPie(ByVal brush As Brush, ByVal rect As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        If _svgMode Then
            _svg.FillPie(brush, rect, startAngle, sweepAngle)
        End If
        _g.FillPie(brush, rect, startAngle, sweepAngle)
    End Sub


    Public Sub FillPolygon(ByVal brush As Brush, ByVal points As PointF())
        If _svgMode Then
            _svg.FillPolygon(brush, points)
        End If
        _g.FillPolygon(brush, points)
    End Sub

    Public Sub DrawPie(ByVal pen As Pen, ByVal rect As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        If _svgMode Then
            _svg.DrawPie(pen, rect, startAngle, sweepAngle)
        End If
        _g.DrawPie(pen, rect, startAngle, sweepAngle)
    End Sub

    Public Sub DrawPolygon(ByVal pen As Pen, ByVal points As PointF())
        If _svgMode Then
            _svg.DrawPolygon(pen, points)
        End If
        _g.DrawPolygon(pen, points)
    End Sub

    Public Sub FillPolygon(ByVal brush As Brush, ByVal p0 As PointF, ByVal p1 As PointF, ByVal p2 As PointF)
        FillPolygon(brush, New PointF() {p0, p1, p2})
    End Sub

    Public Sub DrawPolygon(ByVal pen As Pen, ByVal p0 As PointF, ByVal p1 As PointF, ByVal p2 As PointF)
        DrawPolygon(pen, New PointF() {p0, p1, p2})
    End Sub

    Public Sub RotateTransform(ByVal angle As Single)
        If _svgMode Then
            ' The angle is stored only in svgMode, but the Graphics is rotated in every mode.
            _angle = angle
            _transform = True
        End If
        _g.RotateTransform(angle)
    End Sub

    Public Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single, ByVal order As MatrixOrder)
        If _svgMode Then
            ' The MatrixOrder is not stored. The SVG side gets the same dx and dy whichever order
            ' is used.
            _dx = dx
            _dy = dy
            _transform = True
        End If
        _g.TranslateTransform(dx, dy, order)
    End Sub

    Public Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single)
        If _svgMode Then
            _dx = dx
            _dy = dy
            _transform = True
        End If
        _g.TranslateTransform(dx, dy)
    End Sub

    ''' <summary>
    ''' Clears the stored values whatever the mode, so the next DrawString adds no transform to the
    ''' SVG.
    ''' </summary>
    Public Sub ResetTransform()
        _transform = False
        _angle = 0.0F
        _dx = 0.0F
        _dy = 0.0F
        _g.ResetTransform()
    End Sub

    Public ReadOnly Property g() As Graphics
        Get
            Return _g
        End Get
    End Property

    Public Sub DrawCurve(ByVal pen As Pen, ByVal points As Point())
        If _svgMode Then
            _svg.DrawCurve(pen, points)
        End If
        _g.DrawCurve(pen, points)
    End Sub


    Public Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF
        Return _g.MeasureString(text, font)
    End Function

    Public Function MeasureString(ByVal text As String, ByVal font As Font, ByVal sizef As SizeF, ByVal sf As StringFormat) As SizeF
        Return _g.MeasureString(text, font, sizef, sf)
    End Function

    Public Sub FillBubble(ByVal bs As Brush, ByVal r As Rectangle)
        If _svgMode Then
            ' In svgMode this cast throws InvalidCastException unless bs is a PathGradientBrush.
            ' With svgMode off, any brush is accepted.
            _svg.FillBubble(CType(bs, PathGradientBrush), r)
        End If
        _g.FillEllipse(bs, r)
    End Sub

    Public Sub FillEllipse(ByVal bs As SolidBrush, ByVal r As Rectangle)
        If _svgMode Then
            _svg.FillEllipse(bs.Color, r)
        End If
        _g.FillEllipse(bs, r)
    End Sub

    Public Sub FillEllipse(ByVal bs As SolidBrush, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        FillEllipse(bs, Rectangle.FromLTRB(left, top, left + width, top + height))
    End Sub

    Public Sub FillEllipse(ByVal bs As PathGradientBrush, ByVal r As RectangleF)
        If _svgMode Then
            ' Only the gradient's centre colour reaches the SVG, as a solid ellipse.
            _svg.FillEllipse(bs.CenterColor, Rectangle.FromLTRB(CInt(r.Left), CInt(r.Top), CInt(r.Right), CInt(r.Bottom)))
        End If
        _g.FillEllipse(bs, r)
    End Sub

    Public Sub DrawEllipse(ByVal pen As Pen, ByVal r As Rectangle)
        If _svgMode Then
            _svg.DrawEllipse(pen, r)
        End If
        _g.DrawEllipse(pen, r)
    End Sub

    Public Sub FillRoundedRectangle(ByVal borderColor As Color, ByVal backColor As Color, ByVal p As GraphicsPath)
        If _svgMode Then
            ' The SVG gets a rounded rectangle built from the path's bounds, not the path itself.
            _svg.DrawRectangleRounded(borderColor, backColor, p.GetBounds())
        End If
        ' The brush and pen are created here from the colours and disposed by Using. The caller
        ' supplies only colours.
        Using backBrush As New SolidBrush(backColor)
            _g.FillPath(backBrush, p)
        End Using
        Using borderPen As New Pen(borderColor)
            _g.DrawPath(borderPen, p)
        End Using
    End Sub

    ''' <summary>
    ''' The pen and brush belong to the caller and are not disposed here.
    ''' </summary>
    Public Sub FillRoundedRectangle(ByVal pen As Pen, ByVal brush As LinearGradientBrush, ByVal p As GraphicsPath)
        If _svgMode Then
            _svg.DrawRectangleRounded(pen, brush, p.GetBounds())
        End If
        _g.FillPath(brush, p)
        _g.DrawPath(pen, p)
    End Sub


    ''' <summary>
    ''' Modern look GDI+ 1.1 Compliant rounded rectangle method 
    ''' </summary>
    Public Sub FillRoundedRectangle(ByVal bounds As RectangleF, ByVal cornerRadius As Integer, ByVal outlineColor As Color, ByVal fillColor As Color)
        If _svgMode Then
            _svg.DrawRectangleRounded(outlineColor, fillColor, bounds)
        End If
        Dim outlinePen As Pen = New Pen(outlineColor)
        ' A Pen made from a colour alone has width 1, so outlineWidth is 1. Bounds of (10, 10,
        ' 100, 50) then shrink to (11, 11, 98, 48) on the next line.
        Dim outlineWidth As Integer = Convert.ToInt32(System.Math.Ceiling(outlinePen.Width))
        ' Adjust for pen width.
        bounds = RectangleF.Inflate(bounds, -outlineWidth, -outlineWidth)
        ' Ensure that a line cap does not interfere with the corners.
        outlinePen.StartCap = LineCap.Round
        outlinePen.EndCap = LineCap.Round
        ' Use a path to create a rectangle with rounded corners.
        Dim path As GraphicsPath = New GraphicsPath()
        ' Each corner is an arc in a cornerRadius by cornerRadius box, so the actual radius is
        ' half of cornerRadius. The arcs run clockwise from the top-left corner at 180 degrees,
        ' and CloseAllFigures joins them with straight edges.
        path.AddArc(bounds.X, bounds.Y, cornerRadius, cornerRadius, 180, 90)
        path.AddArc((bounds.X + (bounds.Width - cornerRadius)), bounds.Y, cornerRadius, cornerRadius, 270, 90)
        path.AddArc((bounds.X + (bounds.Width - cornerRadius)), (bounds.Y + (bounds.Height - cornerRadius)), cornerRadius, cornerRadius, 0, 90)
        path.AddArc(bounds.X, (bounds.Y + (bounds.Height - cornerRadius)), cornerRadius, cornerRadius, 90, 90)
        path.CloseAllFigures()

        ' Fill the interior.
        Using fillBrush As New SolidBrush(fillColor)
            _g.FillPath(fillBrush, path)
        End Using
        ' Outline.
        _g.DrawPath(outlinePen, path)
        path.Dispose()
        outlinePen.Dispose()
    End Sub


    ''' <summary>
    ''' Only the Graphics is cleared. Nothing is recorded in the SVG.
    ''' </summary>
    Public Sub Clear(ByVal color As Color)
        _g.Clear(color)
    End Sub
End Class
