Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Layouts"
    ''' <summary>
    ''' Horizontal bars and tornado: room is kept for the item labels at the left and the value
    ''' labels below, which the drawers write outside r.
    ''' </summary>
    Private Sub m_RefreshGraphHorizontal(ByVal r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, True, m_dblShowValuesMin, m_dblShowValuesMax)
        Dim intLabels As Integer = m_intDataTableItemsMaxWidth() + 10
        r = New Rectangle(r.Left + intLabels, r.Top, r.Width - intLabels - 10, r.Height - CInt(_g.MeasureString("0", m_YAxisValuesFont).Height) - 10)
        If r.Width < 1 Or r.Height < 1 Then Exit Sub
        m_rectChart = r
        If m_lngStyle = STYLE2D3D.STYLE2D_TORNADO Then
            m_DrawTornadoGraph(r)
        Else
            m_DrawHorizontalBarGraph(r)
            If m_CalculationStyle <> CALCULATION.CALCULATION_NONE Then m_DrawCalculationHorizontal(r)
        End If
        If m_blnShowValues Then m_vcc.Render(True, r, m_ItemsSelected, Me)
    End Sub

    ''' <summary>
    ''' One gauge per series, laid out in a grid of nearly square cells.
    ''' </summary>
    Private Sub m_RefreshGraphGauge(ByVal r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        m_rectChart = r
        Dim n As Integer = m_arrSeries.Length
        Dim intCols As Integer = CInt(Math.Ceiling(Math.Sqrt(n)))
        Dim intRows As Integer = CInt(Math.Ceiling(n / intCols))
        ' Nothing sets the gauge styles, so each gauge takes its series colour and black pens.
        If m_GaugeBackStyle Is Nothing OrElse m_GaugeBackStyle.Length < n Then
            ReDim m_GaugeBackStyle(n - 1), m_GaugeBorderStyle(n - 1), m_GaugeCentralCircleRadius(n - 1), m_GaugeCentralCircleBackStyle(n - 1)
            ReDim m_GaugeCentralCircleBorderStyle(n - 1), m_GaugeBigTickStyle(n - 1), m_GaugeSmallTickStyle(n - 1), m_GaugeNeedleStyle(n - 1)
            For i As Integer = 0 To n - 1
                m_GaugeBackStyle(i) = New SolidBrush(m_arrSeriesColor(i))
                m_GaugeBorderStyle(i) = m_penBlack
                m_GaugeCentralCircleRadius(i) = 0.15
                m_GaugeCentralCircleBackStyle(i) = New SolidBrush(Color.Gray)
                m_GaugeCentralCircleBorderStyle(i) = m_penBlack
                m_GaugeBigTickStyle(i) = New Pen(Color.Black, 2)
                m_GaugeSmallTickStyle(i) = m_penBlack
                m_GaugeNeedleStyle(i) = New Pen(Color.Black, 3)
            Next
        End If
        For i As Integer = 0 To n - 1
            m_DrawGaugeGraph(New Rectangle(r.Left + (i Mod intCols) * r.Width \ intCols, r.Top + (i \ intCols) * r.Height \ intRows, r.Width \ intCols - 10, r.Height \ intRows - 10), i)
        Next
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Screen points of one series of plain values. In 2D each value sits in the middle of its
    ''' slot; in 3D the series are stepped back by equal shares of the slant as in
    ''' m_DrawLineGraph3d, series 0 nearest. A Nothing value counts as 0. sngBase returns the
    ''' row of the zero level.
    ''' </summary>
    Private Function m_SeriesPoints(ByVal r As Rectangle, ByVal k As Integer, ByVal values As ArrayList, ByVal blnAcum As Boolean, ByVal bln3d As Boolean, ByRef sngBase As Single) As PointF()
        Dim dblMin As Double = If(blnAcum, m_dblSeriesMinYAcum, m_dblSeriesMinY)
        Dim dblRange As Double = If(blnAcum, m_dblSeriesRangeYAcum, m_dblSeriesRangeY)
        Dim dblMiddle As Double = If(blnAcum, m_dblSeriesMiddleYAcum, m_dblSeriesMiddleY)
        Dim dblStep As Double = r.Width / m_lngNumX, dblX As Double = r.Left + dblStep / 2
        Dim dblBottom As Double = r.Bottom, dblHeight As Double = r.Height
        If bln3d Then
            Dim d As Double = (m_arrSeries.Length - k) / m_arrSeries.Length
            dblStep = (r.Width - m_sngSlantX) / Math.Max(m_lngNumX - 1, 1)
            dblX = r.Left + m_sngSlantX - d * m_sngSlantX
            dblBottom = r.Bottom - m_sngSlantY + d * m_sngSlantY
            dblHeight = r.Height - m_sngSlantY
        End If
        sngBase = CSng(dblBottom - dblMiddle / dblRange * dblHeight)
        Dim pts(values.Count - 1) As PointF
        For j As Integer = 0 To values.Count - 1
            pts(j) = New PointF(CSng(dblX + j * dblStep), CSng(dblBottom - (CDbl(If(values(j), 0)) - dblMin) / dblRange * dblHeight))
        Next
        Return pts
    End Function

    ''' <summary>
    ''' Screen points of an XY series as in m_DrawScatterGraph; intDeviation -1 or 1 moves each y
    ''' by the point's third value.
    ''' </summary>
    Private Function m_ScatterPoints(ByVal r As Rectangle, ByVal k As Integer, ByVal intDeviation As Integer) As PointF()
        Dim pts(m_arrSeries(k).Count - 1) As PointF
        For j As Integer = 0 To pts.Length - 1
            Dim v As Object = m_arrSeries(k)(j)
            pts(j) = New PointF(CSng(r.Left + (v(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width), _
                CSng(r.Bottom - (v(1) + If(intDeviation = 0, 0, intDeviation * v(2)) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height))
        Next
        Return pts
    End Function

    ''' <summary>
    ''' Eight points per segment of the cardinal spline (tension 0.5, as Graphics.DrawCurve
    ''' draws it), so two curves of the same length keep matching points.
    ''' </summary>
    Private Function m_SplinePoints(ByVal pts() As PointF) As PointF()
        If pts.Length < 3 Then Return pts
        Dim result As New List(Of PointF)
        For j As Integer = 0 To pts.Length - 2
            Dim p0 As PointF = pts(Math.Max(j - 1, 0)), p1 As PointF = pts(j), p2 As PointF = pts(j + 1), p3 As PointF = pts(Math.Min(j + 2, pts.Length - 1))
            For s As Integer = 0 To 7
                Dim t As Single = s / 8.0F
                result.Add(New PointF(0.5F * (2 * p1.X + (p2.X - p0.X) * t + (2 * p0.X - 5 * p1.X + 4 * p2.X - p3.X) * t * t + (3 * p1.X - p0.X - 3 * p2.X + p3.X) * t * t * t), _
                    0.5F * (2 * p1.Y + (p2.Y - p0.Y) * t + (2 * p0.Y - 5 * p1.Y + 4 * p2.Y - p3.Y) * t * t + (3 * p1.Y - p0.Y - 3 * p2.Y + p3.Y) * t * t * t)))
            Next
        Next
        result.Add(pts(pts.Length - 1))
        Return result.ToArray()
    End Function

    Private Sub m_DrawPolyline(ByVal pen As Pen, ByVal pts() As PointF, ByVal blnSpline As Boolean)
        If blnSpline Then pts = m_SplinePoints(pts)
        For j As Integer = 1 To pts.Length - 1
            _g.DrawLine(pen, pts(j - 1), pts(j))
        Next
    End Sub

    ''' <summary>
    ''' The captions, and the markers when shown, of category series drawn from pts.
    ''' </summary>
    Private Sub m_AddCaptions(ByVal k As Integer, ByVal pts() As PointF, ByVal blnPoints As Boolean)
        For j As Integer = 0 To pts.Length - 1
            If m_arrSeries(k)(j) IsNot Nothing Then
                If m_blnShowValues Or m_blnHotSpots Then m_vcc.AddCaption(New ValueCaption(k, j, pts(j).X, pts(j).Y - m_PointSize - 10, m_arrSeries(k)(j), pts(j).X, pts(j).Y))
                If blnPoints Then DrawPoint(pts(j), k)
            End If
        Next
    End Sub
#End Region

#Region "2D and 3D lines and areas"
    Private Sub m_DrawSplineGraph(ByVal r As Rectangle)
        m_DrawSeries2d(r, True, False, False)
    End Sub

    Private Sub m_DrawSplineAreaGraph(ByVal r As Rectangle)
        m_DrawSeries2d(r, True, True, False)
    End Sub

    Private Sub m_DrawAreaGraph(ByVal r As Rectangle)
        m_DrawSeries2d(r, False, True, True)
    End Sub

    ''' <summary>
    ''' Lines or filled areas, straight or smoothed; a stacked area runs between the running totals
    ''' of the series below it and its own.
    ''' </summary>
    Private Sub m_DrawSeries2d(ByVal r As Rectangle, ByVal blnSpline As Boolean, ByVal blnArea As Boolean, ByVal blnAcum As Boolean)
        If m_lngNumX = 0 Then Exit Sub
        Dim sngBase As Single
        For k As Integer = UBound(m_arrSeries) To 0 Step -1
            Dim pts() As PointF = m_SeriesPoints(r, k, If(blnAcum, m_arrSeriesAcum(k), m_arrSeries(k)), blnAcum, False, sngBase)
            Dim top() As PointF = If(blnSpline, m_SplinePoints(pts), pts)
            If blnArea And top.Length > 1 Then
                Dim outline As New List(Of PointF)(top)
                If blnAcum And k > 0 Then
                    Dim lower() As PointF = m_SeriesPoints(r, k, m_arrSeriesAcum(k - 1), True, False, sngBase)
                    outline.AddRange(If(blnSpline, m_SplinePoints(lower), lower).Reverse())
                Else
                    outline.Add(New PointF(top(top.Length - 1).X, sngBase))
                    outline.Add(New PointF(top(0).X, sngBase))
                End If
                _g.FillPolygon(New LinearGradientBrush(r, m_arrSeriesColor(k), Color.FromArgb(128, m_arrSeriesColor(k)), LinearGradientMode.Vertical), outline.ToArray())
            End If
            m_DrawPolyline(m_arrSeriesLineStyle(k), top, False)
            m_AddCaptions(k, pts, m_blnShowPoints And Not blnArea)
        Next
    End Sub

    Private Sub m_DrawSplineGraph3D(ByVal r As Rectangle)
        m_DrawSeries3d(r, True, False, False)
    End Sub

    Private Sub m_DrawSplineArea3D(ByVal r As Rectangle)
        m_DrawSeries3d(r, True, True, False)
    End Sub

    Private Sub m_DrawStackedAreaGraph3d(ByVal r As Rectangle)
        m_DrawSeries3d(r, False, True, True)
    End Sub

    Private Sub m_DrawSplineStackedArea3D(ByVal r As Rectangle)
        m_DrawSeries3d(r, True, True, True)
    End Sub

    ''' <summary>
    ''' The 3D counterpart of m_DrawSeries2d: each series is a ribbon (Line3dRenderer) or a slab
    ''' (Area3dRenderer) at its own depth, drawn from the back.
    ''' </summary>
    Private Sub m_DrawSeries3d(ByVal r As Rectangle, ByVal blnSpline As Boolean, ByVal blnArea As Boolean, ByVal blnAcum As Boolean)
        If m_lngNumX = 0 Then Exit Sub
        Dim c1, c2, c3, c4 As Color
        Dim sngBase As Single
        Dim sngDx As Single = m_sngSlantX / m_arrSeries.Length, sngDy As Single = m_sngSlantY / m_arrSeries.Length
        m_DrawGrid3d_Start(r, (r.Width - m_sngSlantX) / Math.Max(m_lngNumX - 1, 1), False)
        For k As Integer = UBound(m_arrSeries) To 0 Step -1
            Dim pts() As PointF = m_SeriesPoints(r, k, If(blnAcum, m_arrSeriesAcum(k), m_arrSeries(k)), blnAcum, True, sngBase)
            Dim top() As PointF = If(blnSpline, m_SplinePoints(pts), pts)
            Dim bottom(top.Length - 1) As PointF
            If blnAcum And k > 0 Then
                bottom = m_SeriesPoints(r, k, m_arrSeriesAcum(k - 1), True, True, sngBase)
                If blnSpline Then bottom = m_SplinePoints(bottom)
            Else
                For j As Integer = 0 To top.Length - 1
                    bottom(j) = New PointF(top(j).X, sngBase)
                Next
            End If
            m_CalculateColorRampFromItem(k, 0, c1, c3, c2, c4, False, 0.2)
            For j As Integer = 1 To top.Length - 1
                If blnArea Then
                    Dim a As New Area3dRenderer(_g, New PointF() {bottom(j - 1), top(j - 1), top(j), bottom(j)}, sngDx, sngDy, r, c1, c3, j = 1, j = top.Length - 1)
                Else
                    Dim l As New Line3dRenderer(_g, New RectangleF(top(j - 1).X, top(j - 1).Y, top(j).X - top(j - 1).X, top(j).Y - top(j - 1).Y), sngDx, sngDy, r, c1, c3)
                End If
            Next
            m_AddCaptions(k, pts, False)
        Next
        m_DrawGrid3d_End(r)
        m_DrawGrid3d_Box(r)
    End Sub

    ''' <summary>
    ''' Draws the left face and the floor of the 3D box, the counterparts of the faces that
    ''' m_DrawGrid3d_Box draws last, and a line across the floor every item step.
    ''' </summary>
    Private Sub m_DrawGrid3d_Start(ByVal r As Rectangle, ByVal dblItemWidth As Double, ByVal blnBars As Boolean)
        If m_WallsStyle = STYLEWALLS.STYLEWALLS_NOWALLS Then Exit Sub
        gp = New GraphicsPath
        gp.AddPolygon(New PointF() {New PointF(r.Left, r.Top + m_sngSlantY), New PointF(r.Left + m_sngSlantX, r.Top), New PointF(r.Left + m_sngSlantX, r.Bottom - m_sngSlantY), New PointF(r.Left, r.Bottom)})
        gp.AddPolygon(New PointF() {New PointF(r.Left, r.Bottom), New PointF(r.Left + m_sngSlantX, r.Bottom - m_sngSlantY), New PointF(r.Right, r.Bottom - m_sngSlantY), New PointF(r.Right - m_sngSlantX, r.Bottom)})
        If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
            _g.FillPath(New SolidBrush(Color.FromArgb(64, 148, 232, 255)), gp)
        End If
        _g.DrawPath(m_penBlack, gp)
        ' Bars mark the edges of their slots; lines and areas mark their points.
        If dblItemWidth >= 1 Then
            For x As Double = r.Left + If(blnBars, dblItemWidth, 0) To r.Right - m_sngSlantX - 1 Step dblItemWidth
                _g.DrawLine(New Pen(Color.FromArgb(64, 0, 0, 0)), CSng(x), r.Bottom, CSng(x + m_sngSlantX), r.Bottom - m_sngSlantY)
            Next
        End If
    End Sub

    Private Sub m_DrawPyramidGraph(ByVal r As Rectangle)
        If m_lngNumX = 0 Then Exit Sub
        Dim c1, c2, c3, c4 As Color
        Dim dblSlot As Double = r.Width / m_lngNumX
        Dim dblWidth As Double = Math.Max(dblSlot * (1 - m_sngSeriesGap) / m_arrSeries.Length, 1)
        Dim sngBase As Single = CSng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        For k As Integer = 0 To UBound(m_arrSeries)
            For j As Integer = 0 To m_arrSeries(k).Count - 1
                If m_arrSeries(k)(j) IsNot Nothing Then
                    Dim sngLeft As Single = CSng(r.Left + j * dblSlot + dblSlot * m_sngSeriesGap / 2 + k * dblWidth)
                    Dim apex As New PointF(CSng(sngLeft + dblWidth / 2), CSng(r.Bottom - (m_arrSeries(k)(j) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height))
                    m_CalculateColorRampFromItem(k, j, c1, c3, c2, c4, False, 0.2)
                    ' A lit left face and a shaded right face make the pyramid look solid.
                    _g.FillPolygon(New SolidBrush(c1), New PointF() {New PointF(sngLeft, sngBase), apex, New PointF(apex.X, sngBase)})
                    _g.FillPolygon(New SolidBrush(c3), New PointF() {New PointF(apex.X, sngBase), apex, New PointF(CSng(sngLeft + dblWidth), sngBase)})
                    If m_blnShowValues Or m_blnHotSpots Then m_vcc.AddCaption(New ValueCaption(k, j, apex.X, If(apex.Y <= sngBase, apex.Y - 15, apex.Y + 15), m_arrSeries(k)(j), apex.X, apex.Y))
                End If
            Next
        Next
    End Sub
#End Region

#Region "Radar and XY"
    ''' <summary>
    ''' One spoke per item from the centre, the value rings at the Y dividers, and one closed
    ''' polygon per series, its distance from the centre growing from the minimum.
    ''' </summary>
    Private Sub m_DrawRadarGraph(ByVal r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        m_rectChart = r
        If m_lngNumX = 0 Then Exit Sub
        Dim sngLabel As Single = _g.MeasureString("0", m_XAxisValuesFont).Height
        Dim center As New PointF(r.Left + r.Width / 2.0F, r.Top + r.Height / 2.0F)
        Dim sngRadius As Single = Math.Min(r.Width, r.Height) / 2.0F - sngLabel - 5
        Dim pGrid As New Pen(m_YAxisColor)
        pGrid.DashStyle = DashStyle.Dot
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Dim spoke As Func(Of Integer, Double, PointF) = Function(j, d) New PointF(CSng(center.X + d * Math.Cos(j * 2 * Math.PI / m_lngNumX - Math.PI / 2)), CSng(center.Y + d * Math.Sin(j * 2 * Math.PI / m_lngNumX - Math.PI / 2)))
        Dim pts(CInt(m_lngNumX) - 1) As PointF
        For i As Integer = 1 To CInt(m_lngNumDividersY)
            For j As Integer = 0 To pts.Length - 1
                pts(j) = spoke(j, sngRadius * i / m_lngNumDividersY)
            Next
            _g.DrawPolygon(pGrid, pts)
        Next
        For j As Integer = 0 To pts.Length - 1
            _g.DrawLine(pGrid, center, spoke(j, sngRadius))
            If j <= UBound(m_arrItemsLegend) Then
                Dim p As PointF = spoke(j, sngRadius + sngLabel)
                _g.DrawString(m_arrItemsLegend(j), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), New RectangleF(p.X - 50, p.Y - sngLabel, 100, sngLabel * 2), sf)
            End If
        Next
        For k As Integer = 0 To UBound(m_arrSeries)
            ReDim pts(m_arrSeries(k).Count - 1)
            For j As Integer = 0 To pts.Length - 1
                pts(j) = spoke(j, sngRadius * (CDbl(If(m_arrSeries(k)(j), m_dblSeriesMinY)) - m_dblSeriesMinY) / m_dblSeriesRangeY)
            Next
            If pts.Length > 2 Then _g.FillPolygon(New SolidBrush(Color.FromArgb(64, m_arrSeriesColor(k))), pts)
            If pts.Length > 1 Then _g.DrawPolygon(m_arrSeriesLineStyle(k), pts)
            m_AddCaptions(k, pts, m_blnShowPoints)
        Next
        If m_blnShowValues Then m_vcc.Render(False, r, m_ItemsSelected, Me)
    End Sub

    Private Sub m_DrawScatterLines(ByVal r As Rectangle)
        For k As Integer = 0 To UBound(m_arrSeries)
            m_DrawPolyline(m_arrSeriesLineStyle(k), m_ScatterPoints(r, k, 0), False)
        Next
        m_DrawScatterGraph(r)
    End Sub

    Private Sub m_DrawScatterSplineGraph(ByVal r As Rectangle)
        For k As Integer = 0 To UBound(m_arrSeries)
            m_DrawPolyline(m_arrSeriesLineStyle(k), m_ScatterPoints(r, k, 0), True)
        Next
        m_DrawScatterGraph(r)
    End Sub

    ''' <summary>
    ''' Each point is (x, y, deviation): the spline through y, and dashed splines through y plus
    ''' and minus the deviation.
    ''' </summary>
    Private Sub m_DrawScatterSplineDevGraph(ByVal r As Rectangle)
        For k As Integer = 0 To UBound(m_arrSeries)
            Dim pDev As Pen = CType(m_arrSeriesLineStyle(k).Clone(), Pen)
            pDev.DashStyle = DashStyle.Dash
            m_DrawPolyline(m_arrSeriesLineStyle(k), m_ScatterPoints(r, k, 0), True)
            m_DrawPolyline(pDev, m_ScatterPoints(r, k, 1), True)
            m_DrawPolyline(pDev, m_ScatterPoints(r, k, -1), True)
        Next
        m_DrawScatterGraph(r)
    End Sub
#End Region

#Region "Calculation lines"
    Private Sub m_DrawCalculationAverageSplineVertical(ByVal r As Rectangle)
        m_DrawCalculationCurve(r, True)
    End Sub

    Private Sub m_DrawCalculationAverageSplineHorizontal(ByVal r As Rectangle)
        m_DrawCalculationCurve(r, True)
    End Sub

    Private Sub m_DrawCalculationAverageSpline2D(ByVal r As Rectangle)
        m_DrawCalculationCurve(r, True)
    End Sub

    Private Sub m_DrawCalculationAverageScatterDateTime(ByVal r As Rectangle)
        m_DrawCalculationCurve(r, False)
    End Sub

    Private Sub m_DrawCalculationAverageSplineScatterDateTime(ByVal r As Rectangle)
        m_DrawCalculationCurve(r, True)
    End Sub

    ''' <summary>
    ''' Joins the values of m_arrCalculation, one per item, skipping the Double.MinValue gaps. The
    ''' x of an item follows the style: its band in horizontal bars, the x or date of series 0's
    ''' point in XY styles, its slot otherwise (15 px in from the left for points, as in
    ''' m_DrawCalculationAverageVertical).
    ''' </summary>
    Private Sub m_DrawCalculationCurve(ByVal r As Rectangle, ByVal blnSpline As Boolean)
        If m_lngNumX = 0 Then Exit Sub
        Dim pts As New List(Of PointF)
        Dim dblStep As Double = r.Width / m_lngNumX, x, v As Double
        For j As Integer = 0 To UBound(m_arrCalculation)
            If m_arrCalculation(j) > Double.MinValue Then
                v = (m_arrCalculation(j) - m_dblSeriesMinY) / m_dblSeriesRangeY
                Select Case m_lngStyle
                    Case STYLE2D3D.STYLE2D_HORIZONTAL_BAR
                        pts.Add(New PointF(CSng(r.Left + v * r.Width), CSng(r.Top + (j + 0.5) * r.Height / m_lngNumX)))
                        Continue For
                    Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                        x = r.Left + (m_arrSeries(0)(j)(0).Ticks - m_XAxisMinDateTime.Ticks) / (m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks) * r.Width
                    Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
                        x = r.Left + (m_arrSeries(0)(j)(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width
                    Case STYLE2D3D.STYLE2D_POINT
                        x = r.Left + 15 + j * dblStep
                    Case Else
                        x = r.Left + (j + 0.5) * dblStep
                End Select
                pts.Add(New PointF(CSng(x), CSng(r.Bottom - v * r.Height)))
            End If
        Next
        m_DrawPolyline(m_CalculationLineStyle, pts.ToArray(), blnSpline)
    End Sub
#End Region

End Class
