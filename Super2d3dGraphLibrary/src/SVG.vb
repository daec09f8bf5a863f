''' <summary>
''' Records the drawing calls of CustomGraphics as SVG elements. Coordinates are the chart's
''' points, so the document is width by height units.
''' </summary>
Public Class SVG
    Private _width, _height As Integer
    Private _body As New StringBuilder()
    Private _defs As New StringBuilder()
    Private _ids As Integer

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
        _width = width
        _height = height
    End Sub

    ''' <summary>
    ''' With scaleToFit the drawing fills its viewer (keeping its proportions) instead of having
    ''' a fixed size.
    ''' </summary>
    Public Function GetXml(ByVal scaleToFit As Boolean) As String
        Dim size As String = If(scaleToFit, "width=""100%"" height=""100%"" preserveAspectRatio=""xMidYMid meet""", "width=""" & _width & """ height=""" & _height & """")
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & _
            "<svg xmlns=""http://www.w3.org/2000/svg"" version=""1.1"" " & size & " viewBox=""0 0 " & _width & " " & _height & """>" & vbLf & _
            "<defs>" & vbLf & _defs.ToString() & "</defs>" & vbLf & _body.ToString() & "</svg>" & vbLf
    End Function

    Private Shared Function N(ByVal v As Double) As String
        Return v.ToString("0.##", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Rgb(ByVal c As Color) As String
        Return "rgb(" & c.R & "," & c.G & "," & c.B & ")"
    End Function

    Private Shared Function Paint(ByVal c As Color, ByVal kind As String) As String
        Return kind & "=""" & Rgb(c) & """ " & kind & "-opacity=""" & N(c.A / 255) & """"
    End Function

    Private Function NewId() As String
        _ids += 1
        Return "g" & _ids
    End Function

    ''' <summary>
    ''' The fill or stroke attributes of a brush; gradients become definitions.
    ''' </summary>
    Private Function Paint(ByVal b As Brush, ByVal kind As String) As String
        Dim id As String = NewId()
        If TypeOf b Is SolidBrush Then
            Return Paint(CType(b, SolidBrush).Color, kind)
        ElseIf TypeOf b Is LinearGradientBrush Then
            With CType(b, LinearGradientBrush)
                Dim m() As Single = .Transform.Elements
                _defs.Append("<linearGradient id=""" & id & """ gradientUnits=""userSpaceOnUse"" x1=""" & N(.Rectangle.Left) & """ y1=""" & N(.Rectangle.Top) & """ x2=""" & N(.Rectangle.Right) & """ y2=""" & N(.Rectangle.Top) & """ gradientTransform=""matrix(" & String.Join(" ", Array.ConvertAll(m, Function(v) N(v))) & ")"">")
                _defs.Append("<stop offset=""0"" stop-color=""" & Rgb(.LinearColors(0)) & """ stop-opacity=""" & N(.LinearColors(0).A / 255) & """/>")
                _defs.Append("<stop offset=""1"" stop-color=""" & Rgb(.LinearColors(1)) & """ stop-opacity=""" & N(.LinearColors(1).A / 255) & """/></linearGradient>" & vbLf)
            End With
        ElseIf TypeOf b Is PathGradientBrush Then
            With CType(b, PathGradientBrush)
                Dim r As RectangleF = .Rectangle
                _defs.Append("<radialGradient id=""" & id & """ gradientUnits=""userSpaceOnUse"" cx=""" & N(r.Left + r.Width / 2) & """ cy=""" & N(r.Top + r.Height / 2) & """ r=""" & N(Math.Max(r.Width, r.Height) / 2) & """ fx=""" & N(.CenterPoint.X) & """ fy=""" & N(.CenterPoint.Y) & """>")
                _defs.Append("<stop offset=""0"" stop-color=""" & Rgb(.CenterColor) & """ stop-opacity=""" & N(.CenterColor.A / 255) & """/>")
                _defs.Append("<stop offset=""1"" stop-color=""" & Rgb(.SurroundColors(0)) & """ stop-opacity=""" & N(.SurroundColors(0).A / 255) & """/></radialGradient>" & vbLf)
            End With
        Else
            Return kind & "=""none"""
        End If
        Return kind & "=""url(#" & id & ")"""
    End Function

    Private Function Stroke(ByVal pen As Pen) As String
        Dim s As String = Paint(pen.Brush, "stroke") & " stroke-width=""" & N(pen.Width) & """"
        If pen.DashStyle <> DashStyle.Solid Then
            s &= " stroke-dasharray=""" & N(pen.Width * 4) & "," & N(pen.Width * 2) & """"
        End If
        Return s
    End Function

    Private Sub Add(ByVal element As String)
        _body.Append(element).Append(vbLf)
    End Sub

    Private Shared Function RectAttr(ByVal r As RectangleF) As String
        Return "x=""" & N(r.X) & """ y=""" & N(r.Y) & """ width=""" & N(r.Width) & """ height=""" & N(r.Height) & """"
    End Function

    Private Shared Function EllipseAttr(ByVal r As RectangleF) As String
        Return "cx=""" & N(r.X + r.Width / 2) & """ cy=""" & N(r.Y + r.Height / 2) & """ rx=""" & N(r.Width / 2) & """ ry=""" & N(r.Height / 2) & """"
    End Function

    Private Shared Function PointsAttr(ByVal points() As PointF) As String
        Return "points=""" & String.Join(" ", Array.ConvertAll(points, Function(p) N(p.X) & "," & N(p.Y))) & """"
    End Function

    ''' <summary>
    ''' The path's figures as SVG path data: lines, cubic Béziers and closings.
    ''' </summary>
    Private Shared Function PathData(ByVal path As GraphicsPath) As String
        Dim d As New StringBuilder()
        If path.PointCount = 0 Then Return ""
        Dim pts() As PointF = path.PathPoints
        Dim types() As Byte = path.PathTypes
        Dim i As Integer = 0
        While i < pts.Length
            Select Case types(i) And 7
                Case 0
                    d.Append("M" & N(pts(i).X) & "," & N(pts(i).Y) & " ")
                Case 3
                    d.Append("C")
                    For k As Integer = i To Math.Min(i + 2, pts.Length - 1)
                        d.Append(N(pts(k).X) & "," & N(pts(k).Y) & " ")
                    Next
                    i = Math.Min(i + 2, pts.Length - 1)
                Case Else
                    d.Append("L" & N(pts(i).X) & "," & N(pts(i).Y) & " ")
            End Select
            If (types(i) And &H80) <> 0 Then d.Append("Z ")
            i += 1
        End While
        Return d.ToString().Trim()
    End Function

    Public Sub FillRectangle(ByVal pen As Pen, ByVal brush As Brush, ByVal r As Rectangle)
        Add("<rect " & RectAttr(r) & " " & Paint(brush, "fill") & If(pen Is Nothing, "", " " & Stroke(pen)) & "/>")
    End Sub

    Public Sub DrawRectangle(ByVal pen As Pen, ByVal r As Rectangle)
        Add("<rect " & RectAttr(r) & " fill=""none"" " & Stroke(pen) & "/>")
    End Sub

    Public Sub DrawRectangleBlurred(ByVal brush As PathGradientBrush, ByVal r As Rectangle)
        Dim id As String = NewId()
        _defs.Append("<filter id=""" & id & """><feGaussianBlur stdDeviation=""3""/></filter>" & vbLf)
        Add("<rect " & RectAttr(r) & " " & Paint(brush, "fill") & " filter=""url(#" & id & ")""/>")
    End Sub

    Public Sub DrawRectangleRounded(ByVal borderColor As Color, ByVal backColor As Color, ByVal r As RectangleF)
        DrawRectangleRounded(New Pen(borderColor), New SolidBrush(backColor), r)
    End Sub

    Public Sub DrawRectangleRounded(ByVal pen As Pen, ByVal brush As Brush, ByVal r As RectangleF)
        Dim radius As String = N(Math.Min(r.Width, r.Height) / 4)
        Add("<rect " & RectAttr(r) & " rx=""" & radius & """ ry=""" & radius & """ " & Paint(brush, "fill") & " " & Stroke(pen) & "/>")
    End Sub

    Public Sub DrawLine(ByVal pen As Pen, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Add("<line x1=""" & x1 & """ y1=""" & y1 & """ x2=""" & x2 & """ y2=""" & y2 & """ " & Stroke(pen) & "/>")
    End Sub

    Public Sub DrawPath(ByVal pen As Pen, ByVal path As GraphicsPath)
        Add("<path d=""" & PathData(path) & """ fill=""none"" " & Stroke(pen) & "/>")
    End Sub

    Public Sub FillPath(ByVal brush As Brush, ByVal path As GraphicsPath)
        Dim rule As String = If(path.FillMode = FillMode.Alternate, "evenodd", "nonzero")
        Add("<path d=""" & PathData(path) & """ fill-rule=""" & rule & """ " & Paint(brush, "fill") & "/>")
    End Sub

    Public Sub FillPie(ByVal brush As Brush, ByVal rect As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        Dim p As New GraphicsPath()
        p.AddPie(rect, startAngle, sweepAngle)
        FillPath(brush, p)
    End Sub

    Public Sub DrawPie(ByVal pen As Pen, ByVal rect As Rectangle, ByVal startAngle As Single, ByVal sweepAngle As Single)
        Dim p As New GraphicsPath()
        p.AddPie(rect, startAngle, sweepAngle)
        DrawPath(pen, p)
    End Sub

    Public Sub DrawCurve(ByVal pen As Pen, ByVal points As Point())
        Dim p As New GraphicsPath()
        p.AddCurve(points)
        DrawPath(pen, p)
    End Sub

    Public Sub FillPolygon(ByVal brush As Brush, ByVal points As PointF())
        Add("<polygon " & PointsAttr(points) & " " & Paint(brush, "fill") & "/>")
    End Sub

    Public Sub DrawPolygon(ByVal pen As Pen, ByVal points As PointF())
        Add("<polygon " & PointsAttr(points) & " fill=""none"" " & Stroke(pen) & "/>")
    End Sub

    Public Sub FillEllipse(ByVal c As Color, ByVal r As Rectangle)
        Add("<ellipse " & EllipseAttr(r) & " " & Paint(c, "fill") & "/>")
    End Sub

    Public Sub FillBubble(ByVal brush As PathGradientBrush, ByVal r As Rectangle)
        Add("<ellipse " & EllipseAttr(r) & " " & Paint(brush, "fill") & "/>")
    End Sub

    Public Sub DrawEllipse(ByVal pen As Pen, ByVal r As Rectangle)
        Add("<ellipse " & EllipseAttr(r) & " fill=""none"" " & Stroke(pen) & "/>")
    End Sub

    ''' <summary>
    ''' Text laid out in a rectangle: the StringFormat's alignments pick the anchor edge.
    ''' </summary>
    Public Sub DrawText(ByVal text As String, ByVal font As Font, ByVal c As Color, ByVal rf As RectangleF, ByVal sf As StringFormat)
        Dim x As Single = rf.Left + rf.Width * sf.Alignment / 2
        Dim y As Single = rf.Top + rf.Height * sf.LineAlignment / 2
        DrawText(text, font, c, x, y, sf)
    End Sub

    Public Sub DrawText(ByVal text As String, ByVal font As Font, ByVal c As Color, ByVal x As Single, ByVal y As Single, ByVal sf As StringFormat)
        Dim anchor() As String = {"start", "middle", "end"}
        Dim baseline() As String = {"text-before-edge", "central", "text-after-edge"}
        Add("<text x=""" & N(x) & """ y=""" & N(y) & """ text-anchor=""" & anchor(sf.Alignment) & """ dominant-baseline=""" & baseline(sf.LineAlignment) & """ font-family=""" & Security.SecurityElement.Escape(font.Name) & """ font-size=""" & N(font.SizeInPoints) & """" & _
            If(font.Bold, " font-weight=""bold""", "") & If(font.Italic, " font-style=""italic""", "") & " " & Paint(c, "fill") & ">" & Security.SecurityElement.Escape(text) & "</text>")
    End Sub

    ''' <summary>
    ''' Opens a group that moves by (dx, dy) and rotates by angle degrees, as the Graphics does;
    ''' TransformReset closes it.
    ''' </summary>
    Public Sub TransformApply(ByVal angle As Single, ByVal dx As Single, ByVal dy As Single)
        _body.Append("<g transform=""translate(" & N(dx) & "," & N(dy) & ") rotate(" & N(angle) & ")"">" & vbLf)
    End Sub

    Public Sub TransformReset()
        _body.Append("</g>" & vbLf)
    End Sub
End Class
