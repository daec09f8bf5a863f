' Draws pseudo-3D chart shapes onto a CustomGraphics surface by pushing 2D outlines back along a
' depth offset given as dx and dy. Each renderer does all its drawing inside its constructor, so
' creating an instance is the draw call and the object holds nothing afterwards. The area and bar
' renderers fill depth faces with opaque darkened and lightened copies of the colours before the
' front face, so the front covers them. The line renderer thickens a segment into a ribbon, and
' the cylinder renderer stacks one ellipse per pixel row.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D


<Description("Clase para el dibujado de áreas en 3d")> _
Friend Class Area3dRenderer
	''' <summary>
	''' Darkens the first colour and lightens the second by 0.2, then rebuilds both with alpha 255,
	''' so depth faces stay opaque even for translucent inputs; the ByVal reassignments do not reach
	''' the caller.
	''' </summary>
	Private Sub m_CalculateColorRamp(ByVal c1 As Color, ByVal c2 As Color, ByRef c1a As Color, ByRef c2a As Color)
		c1 = ControlPaint.Dark(c1, 0.2F)
		c2 = ControlPaint.Light(c2, 0.2F)

		c1a = Color.FromArgb(255, CType(c1.R, Integer), CType(c1.G, Integer), CType(c1.B, Integer))
		c2a = Color.FromArgb(255, CType(c2.R, Integer), CType(c2.G, Integer), CType(c2.B, Integer))
	End Sub

	''' <summary>
	''' Expects at least four points: the slab is the edge from point 1 to point 2 pushed back by
	''' (dx, -dy), and points 0 and 3 close the other sides. c2 comes before c1 in the parameters,
	''' yet every gradient runs from c1 at the top of rColor to c2.
	''' </summary>
	Public Sub New(ByVal g As CustomGraphics, ByVal points() As PointF, ByVal dx As Single, ByVal dy As Single, ByVal rColor As Rectangle, ByVal c2 As Color, ByVal c1 As Color, ByVal blnPrimero As Boolean, ByVal blnUltimo As Boolean)
		Dim p1, p2, bordes As GraphicsPath

		p1 = New GraphicsPath()
		p2 = New GraphicsPath()
		bordes = New GraphicsPath()

		Dim pen_bordes As Pen = New Pen(Color.FromArgb(32, 0, 0, 0), 1)
		pen_bordes.LineJoin = LineJoin.Bevel

		Dim c1a, c2a As Color
		m_CalculateColorRamp(c1, c2, c1a, c2a)

		Dim brDepth As New LinearGradientBrush(rColor, c1a, c2a, LinearGradientMode.Vertical)
		Dim brFront As New LinearGradientBrush(rColor, c1, c2, LinearGradientMode.Vertical)

		' Screen Y grows downward, so this branch runs when point 1 is level with or above point
		' 0. Both branches fill the slab (p1) and the side face from point 2 to point 3's height
		' (p2). The other branch also fills a face from point 0 to point 3 and draws no outline on
		' the slab.
		If points(0).Y >= points(1).Y Then
			p1.StartFigure()
			p1.AddLine(points(1).X, points(1).Y, points(1).X + dx, points(1).Y - dy)
			p1.AddLine(points(1).X + dx, points(1).Y - dy, points(2).X + dx, points(2).Y - dy)
			p1.AddLine(points(2).X + dx, points(2).Y - dy, points(2).X, points(2).Y)
			p1.CloseFigure()

			g.FillPath(brDepth, p1)

			p2.StartFigure()
			p2.AddLine(points(2).X, points(2).Y, points(2).X + dx, points(2).Y - dy)
			p2.AddLine(points(2).X + dx, points(2).Y - dy, points(2).X + dx, points(3).Y - dy)
			p2.AddLine(points(2).X + dx, points(3).Y - dy, points(3).X, points(3).Y)
			p2.CloseFigure()

			g.FillPath(brDepth, p2)

			g.FillPolygon(brFront, points)

			' For points (0,10) and (20,5) the width 20 beats the rise 5, so the whole slab is
			' outlined. A steeper rising edge gets only its front line.
			If points(2).Y > points(1).Y Or Math.Abs(points(1).X - points(2).X) > Math.Abs(points(1).Y - points(2).Y) Then
				g.DrawPath(pen_bordes, p1)
			Else
				g.DrawLine(pen_bordes, points(1).X, points(1).Y, points(2).X, points(2).Y)
			End If

		Else
			p1.StartFigure()
			p1.AddLine(points(1).X, points(1).Y, points(1).X + dx, points(1).Y - dy)
			p1.AddLine(points(1).X + dx, points(1).Y - dy, points(2).X + dx, points(2).Y - dy)
			p1.AddLine(points(2).X + dx, points(2).Y - dy, points(2).X, points(2).Y)
			p1.CloseFigure()

			g.FillPath(brDepth, p1)

			p2.StartFigure()
			p2.AddLine(points(2).X, points(2).Y, points(2).X + dx, points(2).Y - dy)
			p2.AddLine(points(2).X + dx, points(2).Y - dy, points(2).X + dx, points(3).Y - dy)
			p2.AddLine(points(2).X + dx, points(3).Y - dy, points(3).X, points(3).Y)
			p2.CloseFigure()

			g.FillPath(brDepth, p2)

			bordes.StartFigure()
			bordes.AddLine(points(0).X, points(0).Y, points(0).X + dx, points(0).Y - dy)
			bordes.AddLine(points(0).X + dx, points(0).Y - dy, points(2).X + dx, points(3).Y - dy)
			bordes.AddLine(points(2).X + dx, points(3).Y - dy, points(3).X, points(3).Y)
			bordes.CloseFigure()

			g.FillPath(brDepth, bordes)

			g.FillPolygon(brFront, points)

		End If

		' The first segment gets its left edge and the last segment its right edge. A segment
		' flagged as both only gets the left one, because ElseIf skips the second test.
		If blnPrimero Then
			g.DrawLine(pen_bordes, points(0).X, points(0).Y, points(1).X, points(1).Y)
		ElseIf blnUltimo Then
			g.DrawLine(pen_bordes, points(2).X, points(2).Y, points(3).X, points(3).Y)
		End If

		brDepth.Dispose()
		brFront.Dispose()
		p1.Dispose()
		p2.Dispose()
		bordes.Dispose()
		pen_bordes.Dispose()


	End Sub
End Class

Friend Class vector
	Private _x As Single
	Private _y As Single
	Private _z As Single

	Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
		_x = x
		_y = y
		_z = z
	End Sub

	Public Property x() As Single
		Get
			Return _x
		End Get
		Set(ByVal Value As Single)
			Me._x = Value
		End Set
	End Property

	Public Property y() As Single
		Get
			Return _y
		End Get
		Set(ByVal Value As Single)
			Me._y = Value
		End Set
	End Property

	Public Property z() As Single
		Get
			Return _z
		End Get
		Set(ByVal Value As Single)
			Me._z = Value
		End Set
	End Property

	''' <summary>
	''' Projects by dropping z, so vectors that differ only in depth map to the same point.
	''' </summary>
	Public Function toPointF() As PointF
		Return New PointF(_x, _y)
	End Function

	Public Shared Operator -(ByVal v1 As vector, ByVal v2 As vector) As vector
		Return New vector(v1.x - v2.x, v1.y - v2.y, v1.z - v2.z)
	End Operator

	''' <summary>
	''' The * operator is the cross product, not a dot or component-wise product: (1,0,0) * (0,1,0)
	''' gives (0,0,1), and swapping the operands flips the sign.
	''' </summary>
	Public Shared Operator *(ByVal v1 As vector, ByVal v2 As vector) As vector
		Return New vector(v1.y * v2.z - v1.z * v2.y, v2.x * v1.z - v2.z * v1.x, _
						   v1.x * v2.y - v1.y * v2.x)
	End Operator

	''' <summary>
	''' Divides each component by the Euclidean length, so (3,4,0) becomes (0.6,0.8,0). A zero
	''' vector gives NaN components, because 0/0 is NaN in floating point.
	''' </summary>
	Public Function Norm() As vector
		Dim mod_v As Single
		mod_v = Math.Sqrt(_x * _x + _y * _y + _z * _z)
		Return New vector(_x / mod_v, _y / mod_v, _z / mod_v)
	End Function
End Class

<Description("Clase para el dibujado de rectángulos en 3d")> _
Friend Class Cylinder3dRenderer
	Private Sub m_CalculateColorRamp(ByVal col As Color, ByRef c1 As Color, ByRef c2 As Color)
		c1 = ControlPaint.Dark(col, 0.2F)
		c2 = ControlPaint.Light(col, 0.2F)
	End Sub

	''' <summary>
	''' Draws an upright cylinder centred horizontally in r, with each cross-section an ellipse dx
	''' wide and dy tall. Rows are painted from r.Bottom up to r.Top, so each ellipse overlaps the
	''' one below and the top cap ends up in front.
	''' </summary>
	Public Sub New(ByVal g As CustomGraphics, ByVal r As RectangleF, ByVal dx As Single, ByVal dy As Single, ByVal col As Color)
		Dim bordes As GraphicsPath

		bordes = New GraphicsPath()

		Dim pen As Pen = New Pen(Color.Black, 2)
		pen.LineJoin = LineJoin.Bevel

		Dim c1, c2 As Color

		m_CalculateColorRamp(col, c1, c2)

		' Dibujamosel fondo
		Dim i As Integer
		' The conversion to Integer rounds to the nearest whole number, so a Bottom of 100.6
		' starts the loop at 101.
		For i = CType(r.Bottom, Integer) To CType(r.Top, Integer) Step -1
			Dim rCoord As Rectangle = New Rectangle(r.Left + (r.Width / 2) - (dx / 2), i - dy / 2, dx, dy)

			' Only the end rows get filled caps. Because i is a whole number compared with
			' Singles, a fractional r.Bottom or r.Top matches no row, and that end is drawn only
			' as a ring.
			If i = r.Bottom Or i = r.Top Then
				Dim rf As GraphicsPath = New GraphicsPath()
				rf.AddEllipse(rCoord)
				Dim ret As New PathGradientBrush(rf)
				' Putting the centre a third of the way in from the top-left corner places the
				' lighter c2 highlight off-centre, with the darker c1 at the rim.
				ret.CenterPoint = New PointF(rCoord.X + rCoord.Width / 3, rCoord.Y + rCoord.Height / 3)
				ret.SurroundColors = New Color() {c1}
				ret.CenterColor = c2
				g.FillEllipse(ret, rCoord)
				ret.Dispose()
				rf.Dispose()
			Else
				' Middle rows are only outlines shaded left to right, and the Using blocks release
				' the brush and pen on every row.
				Using ringBrush As New LinearGradientBrush(rCoord, c1, c2, LinearGradientMode.Horizontal)
					Using ringPen As New Pen(ringBrush)
						g.DrawEllipse(ringPen, rCoord)
					End Using
				End Using
			End If
		Next
		pen.Dispose()
		bordes.Dispose()
	End Sub
End Class

<Description("Clase para el dibujado de líneas en 3d")> _
Friend Class Line3dRenderer

	Private Sub m_CalculateColorRamp(ByVal c1 As Color, ByVal c2 As Color, ByRef c1a As Color, ByRef c2a As Color)
		c1 = ControlPaint.Dark(c1, 0.2F)
		c2 = ControlPaint.Light(c2, 0.2F)

		c1a = Color.FromArgb(255, CType(c1.R, Integer), CType(c1.G, Integer), CType(c1.B, Integer))
		c2a = Color.FromArgb(255, CType(c2.R, Integer), CType(c2.G, Integer), CType(c2.B, Integer))
	End Sub

	''' <summary>
	''' The segment runs from r's top-left corner to its bottom-right corner, and a negative height
	''' makes it slope the other way. It is thickened by dy downward and pushed back by dx to the
	''' right.
	''' </summary>
	Public Sub New(ByVal g As CustomGraphics, ByVal r As RectangleF, ByVal dx As Single, ByVal dy As Single, ByVal rColor As Rectangle, ByVal c2 As Color, ByVal c1 As Color)
		Dim p1 As GraphicsPath

		p1 = New GraphicsPath()

		Dim pen_bordes As Pen = New Pen(Color.FromArgb(64, 0, 0, 0), 1)
		pen_bordes.LineJoin = LineJoin.Bevel

		Dim c1a, c2a As Color

		m_CalculateColorRamp(c1, c2, c1a, c2a)

		' With Top above Bottom, this branch fills and outlines the shifted top face first, then
		' the end cap at the right end, then the front face.
		If r.Top < r.Bottom Then
			p1.StartFigure()
			p1.AddLine(r.Left, r.Top, r.Left + dx, r.Top)
			p1.AddLine(r.Left + dx, r.Top, r.Right + dx, r.Bottom)
			p1.AddLine(r.Right + dx, r.Bottom, r.Right, r.Bottom)
			p1.CloseFigure()

			g.FillPath(New LinearGradientBrush(rColor, c1, c2, LinearGradientMode.Vertical), p1)
			g.DrawPath(pen_bordes, p1)

			' Reset empties the path so the same GraphicsPath can hold the next face.
			p1.Reset()

			p1.StartFigure()
			p1.AddLine(r.Right, r.Bottom, r.Right + dx, r.Bottom)
			p1.AddLine(r.Right + dx, r.Bottom, r.Right + dx, r.Bottom + dy)
			p1.AddLine(r.Right + dx, r.Bottom + dy, r.Right, r.Bottom + dy)
			p1.CloseFigure()

			g.FillPath(New LinearGradientBrush(rColor, c1a, c2a, LinearGradientMode.Vertical), p1)
			g.DrawPath(pen_bordes, p1)

			p1.Reset()

			p1.StartFigure()
			p1.AddLine(r.Left, r.Top, r.Right, r.Bottom)
			p1.AddLine(r.Right, r.Bottom, r.Right, r.Bottom + dy)
			p1.AddLine(r.Right, r.Bottom + dy, r.Left, r.Top + dy)
			p1.CloseFigure()

			g.FillPath(New LinearGradientBrush(rColor, c1, c2, LinearGradientMode.Vertical), p1)
			g.DrawPath(pen_bordes, p1)

		Else
			' Swapping Top and Bottom gives a non-negative height, while the segment below still
			' runs from the original Top on the left to the original Bottom on the right. On this
			' branch coordinates become whole numbers, because Rectangle holds Integers.
			r = Rectangle.FromLTRB(r.Left, r.Bottom, r.Right, r.Top)

			' Here the front face comes first, then the depth-coloured underside along its lower
			' edge, then the end cap.
			p1.StartFigure()
			p1.AddLine(r.Left, r.Bottom, r.Right, r.Top)
			p1.AddLine(r.Right, r.Top, r.Right, r.Top + dy)
			p1.AddLine(r.Right, r.Top + dy, r.Left, r.Bottom + dy)
			p1.CloseFigure()

			g.FillPath(New LinearGradientBrush(rColor, c1, c2, LinearGradientMode.Vertical), p1)
			g.DrawPath(pen_bordes, p1)

			p1.Reset()

			p1.StartFigure()
			p1.AddLine(r.Left, r.Bottom + dy, r.Right, r.Top + dy)
			p1.AddLine(r.Right, r.Top + dy, r.Right + dx, r.Top + dy)
			p1.AddLine(r.Right + dx, r.Top + dy, r.Left + dx, r.Bottom + dy)
			p1.CloseFigure()

			g.FillPath(New LinearGradientBrush(rColor, c1a, c2a, LinearGradientMode.Vertical), p1)
			g.DrawPath(pen_bordes, p1)

			p1.Reset()

			p1.StartFigure()
			p1.AddLine(r.Right, r.Top, r.Right + dx, r.Top)
			p1.AddLine(r.Right + dx, r.Top, r.Right + dx, r.Top + dy)
			p1.AddLine(r.Right + dx, r.Top + dy, r.Right, r.Top + dy)
			p1.CloseFigure()

			g.FillPath(New LinearGradientBrush(rColor, c1, c2, LinearGradientMode.Vertical), p1)
			g.DrawPath(pen_bordes, p1)

		End If

	End Sub

End Class

<Description("Clase para el dibujado de rectángulos en 3d")> _
Friend Class Rectangle3dRenderer

	''' <summary>
	''' Draws a 3D bar: r is the front face, and the top and right faces go back by (dx, -dy).
	''' The front face is filled last so it covers the others.
	''' </summary>
	Public Sub New(ByVal g As CustomGraphics, ByVal r As RectangleF, ByVal dx As Single, ByVal dy As Single, ByVal rColor As Rectangle, ByVal c2 As Color, ByVal c1 As Color)
		Dim pen_bordes As Pen = New Pen(Color.FromArgb(64, 0, 0, 0), 1)
		pen_bordes.LineJoin = LineJoin.Bevel

		' The depth faces are darker and lighter, opaque copies of the colours.
		Dim c1a As Color = Color.FromArgb(255, ControlPaint.Dark(c1, 0.2F))
		Dim c2a As Color = Color.FromArgb(255, ControlPaint.Light(c2, 0.2F))

		' Top face, then right face.
		Dim caras()() As PointF = { _
			New PointF() {New PointF(r.Left, r.Top), New PointF(r.Left + dx, r.Top - dy), New PointF(r.Right + dx, r.Top - dy), New PointF(r.Right, r.Top)}, _
			New PointF() {New PointF(r.Right, r.Top), New PointF(r.Right + dx, r.Top - dy), New PointF(r.Right + dx, r.Bottom - dy), New PointF(r.Right, r.Bottom)}}
		' Each side face gets its own gradient over rColor, from the darkened c1 at the top to the
		' lightened c2, and is outlined straight after it is filled.
		For Each cara As PointF() In caras
			g.FillPolygon(New LinearGradientBrush(rColor, c1a, c2a, LinearGradientMode.Vertical), cara)
			g.DrawPolygon(pen_bordes, cara)
		Next

		g.FillRectangle(New LinearGradientBrush(rColor, c1, c2, LinearGradientMode.Vertical), r)
		' The outline uses r rounded to whole pixels, so an X of 10.4 draws at 10 while the fill
		' keeps the fractional edges.
		g.DrawRectangle(pen_bordes, Rectangle.Round(r))

	End Sub

End Class
