' Draws five chart types (scatter, bubble, two stacked-bar variants and line) into a given
' rectangle using the control's graphics object `_g` and the series arrays `m_arrSeries`, whose
' per-series min, range and middle values must be computed before any of these routines runs. Each
' routine walks every series and then every item in it, maps data values to pixel coordinates
' inside the rectangle, and paints with per-series colours. When values or hotspots are enabled,
' each plotted item also queues a caption in `m_vcc`. Every routine exits at once when `m_lngNumX`
' is zero.
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl

#Region " series dimensions and data "

#End Region

    'values view options
    'view options

    'hotspots properties

#Region " Draw Graphs "

    ''' <summary>
    ''' Plots each series' items as points. Each item is expected to be an array whose elements 0
    ''' and 1 are the X and Y values.
    ''' </summary>
    Private Sub m_DrawScatterGraph(ByVal r As Rectangle)
        Dim v As Object
        Dim i As Integer
        Dim y As Integer
        Dim x1 As Long
        Dim y1 As Long
        Dim xPos As Single
        Dim yPos As Single
        If m_lngNumX = 0 Then Exit Sub
        'se asume la misma cantidad de puntos para cada serie
        i = UBound(m_arrSeries)
        'calculate center
        x1 = r.Left + (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)
        y1 = r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        For y = 0 To i
            For Each v In m_arrSeries(y) ' each item of a sub-array
                Try
                    ' A non-array item ends the whole drawing, not just the current series.
                    If Not IsArray(v) Then Exit Sub
                    xPos = (v(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width) + x1
                    ' Y grows upward: after the middle terms cancel, yPos is r.Bottom - (Y - minY)
                    ' / rangeY * r.Height.
                    yPos = y1 - ((v(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                    m_DrawPoint(xPos, yPos, m_arrSeriesColor(y))
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption reads "X:Y" in number format. It sits 15 pixels above the
                        ' point and is anchored at the point itself.
                        m_vcc.AddCaption(New ValueCaption(xPos, yPos - 15, CDbl(v(0)).ToString("N") & ":" & CDbl(v(1)).ToString("N"), xPos, yPos))
                    End If
                Catch ex As Exception
                End Try
            Next v
        Next y

    End Sub

    'draw bubbles instead of rectangles
    Private Sub m_DrawBubbleGraph(ByVal r As Rectangle)
        Dim colorLighter As Color
        Dim colorDarkerFill As Color
        Dim colorLighterFill As Color
        Dim colorDarker As Color
        Dim xPos As Single
        Dim yPos As Long
        Dim i As Integer
        Dim y As Integer
        Dim x1 As Long
        Dim y1 As Long
        Dim radius As Single
        Dim v As Object
        Dim rectBubble As Rectangle
        Dim rectBubbleShadow As Rectangle

        Dim olw As SizeF
        Dim doubleRadius As Single
        Dim sf As New StringFormat

        If m_lngNumX = 0 Then Exit Sub

        ' This is the width of the largest Z value as text, measured in the values font. It
        ' decides below whether a label fits inside a bubble.
        olw = Me._g.MeasureString(m_dblSeriesMaxZ.ToString("N"), m_ValuesFont)

        'se asume la misma cantidad de puntos para cada serie
        i = UBound(m_arrSeries)

        doubleRadius = CSng(r.Width / m_lngNumX)
        radius = CSng(doubleRadius * (0.75 / (i + 1)))

        y1 = r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        x1 = r.Left + (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width)

        'format for symbols
        sf.Alignment = StringAlignment.Far
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        For y = 0 To i
            'get color
            m_CalculateColorRamp(y, colorDarker, colorLighterFill, colorLighter, colorDarkerFill, True)

            For Each v In m_arrSeries(y) ' each item of a sub-array
                Try
                    If Not IsArray(v) Then Exit Sub

                    'calculate coordinates
                    xPos = (v(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width) + x1
                    ' yPos is a Long, so the vertical centre is rounded to a whole pixel.
                    yPos = y1 - ((v(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                    'calculate radius
                    radius = m_BubbleMaxRadius * Math.Abs(v(2)) / m_dblSeriesRangeZ

                    'draw Bubble
                    rectBubble = New Rectangle(xPos - radius / 2, yPos - radius / 2, radius, radius)

                    If v(2) > 0 Then
                        If m_blnShadow Then
                            'calculate shadow rectangle
                            Dim p As New GraphicsPath
                            ' The shadow is a copy of the bubble square moved 5 pixels right and
                            ' down. It is drawn first so the bubble covers most of it.
                            rectBubbleShadow = Rectangle.FromLTRB(rectBubble.X, rectBubble.Y, rectBubble.Right, rectBubble.Bottom)
                            rectBubbleShadow.Offset(5, 5)
                            p.AddEllipse(rectBubbleShadow)
                            Dim pthGrBrushBackShadow As New PathGradientBrush(p)
                            pthGrBrushBackShadow.SurroundColors = New Color() {colorLighter}
                            pthGrBrushBackShadow.CenterColor = colorDarkerFill
                            Me._g.FillBubble(pthGrBrushBackShadow, rectBubbleShadow)
                            pthGrBrushBackShadow.Dispose()
                            p.Dispose()
                        End If

                        Dim p1 As New GraphicsPath
                        p1.AddEllipse(rectBubble)

                        Dim pthGrBrushBack As New PathGradientBrush(p1)
                        ' Moving the gradient centre a quarter of the size up and left puts the
                        ' light spot off-centre, which gives a lit-sphere look.
                        pthGrBrushBack.CenterPoint = New PointF(xPos - radius / 4, yPos - radius / 4)
                        pthGrBrushBack.SurroundColors = New Color() {colorDarker}
                        pthGrBrushBack.CenterColor = colorLighterFill
                        Me._g.FillBubble(pthGrBrushBack, rectBubble)
                        pthGrBrushBack.Dispose()
                        p1.Dispose()
                    Else
                        Me._g.FillBubble(New SolidBrush(Color.White), rectBubble)
                    End If
                    ' A faint outline at alpha 32 is drawn for both positive and non-positive
                    ' bubbles.
                    Me._g.DrawEllipse(New Pen(Color.FromArgb(32, 0, 0, 0)), rectBubble)

                    'draw value
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' If the bubble is wider than the widest value text, the label goes at its
                        ' centre. Otherwise it goes above the bubble, 15 pixels past its top edge,
                        ' anchored at the centre.
                        If radius > olw.Width Then
                            m_vcc.AddCaption(New ValueCaption(xPos, yPos, v(2)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(xPos, yPos - (15 + radius / 2), v(2), xPos, yPos))
                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            Next v
        Next y

    End Sub

    ''' <summary>
    ''' Draws stacked bars where each item's height is its share of m_arrSeriesSum at the same item
    ''' position. Series at the same position stack on top of each other.
    ''' </summary>
    Private Sub m_DrawAcumGraph(ByVal r As Rectangle)
        Dim colorLighter As Color
        Dim colorDarkerFill As Color
        Dim colorLighterFill As Color
        Dim colorDarker As Color
        Dim v As Object
        Dim i As Integer
        Dim x As Long
        Dim indexSerie As Long
        Dim h As Long
        Dim aux() As Long
        Dim x11 As Single
        Dim rect As Rectangle
        Dim w As Single
        Dim doubleW As Single
        Dim sf As New StringFormat

        If m_lngNumX = 0 Then Exit Sub

        'se asume la misma cantidad de elementos para cada serie
        i = UBound(m_arrSeries)

        ' Each position gets a slot of doubleW pixels, and the bar fills 75% of it. An offset of
        ' 12.5% at the start centres the bar. For example, with width 400 and 4 positions, doubleW
        ' is 100, w is 75, and the first bar spans 12.5 to 87.5 past r.Left.
        doubleW = CSng(r.Width / m_lngNumX)
        w = doubleW * 0.75
        'format for symbols
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        'Draw shadow
        If m_blnShadow Then
            'reset counter
            ReDim aux(m_lngNumX)
            For x = 0 To i
                'calculates positions of rectangle
                x11 = r.Left + doubleW * 0.125
                'get color
                m_CalculateColorRamp(x, colorDarker, colorLighterFill, colorLighter, colorDarkerFill, True)

                'for each item of a sub-array
                indexSerie = -1
                For Each v In m_arrSeries(x)
                    Try
                        indexSerie += 1
                        'calculate height
                        If m_arrSeriesSum(indexSerie) <> 0 Then
                            ' For example, with v = 30, a sum of 120 and r.Height = 200, h is 50.
                            ' h is a Long, so tiny shares round to 0 and are then forced to 1
                            ' pixel so the segment stays visible.
                            h = Math.Abs(v) / m_arrSeriesSum(indexSerie) * r.Height
                            If h = 0 Then h = 1 ' if value less than scale we use a default of 1
                        Else
                            h = 1 ' if value less than scale we use a default of 1
                        End If
                        ' acumulates value
                        aux(indexSerie) = aux(indexSerie) + h

                        rect = New Rectangle(x11, r.Bottom - aux(indexSerie), w, h)
                        'draw shadow rectangle
                        Me.m_DrawRectShadow(rect, colorDarker, colorLighterFill)
                        x11 = x11 + doubleW
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                Next v
            Next x
        End If

        'reset counter
        ReDim aux(m_lngNumX)
        For x = 0 To i
            'calculates positions of rectangle
            x11 = r.Left + doubleW * 0.125
            'get color
            m_CalculateColorRamp(x, colorDarker, colorLighterFill, colorLighter, colorDarkerFill, True)

            'for each item of a sub-array
            indexSerie = -1
            For Each v In m_arrSeries(x)
                Try
                    indexSerie += 1
                    'calculate height
                    If m_arrSeriesSum(indexSerie) <> 0 Then
                        h = Math.Abs(v) / m_arrSeriesSum(indexSerie) * r.Height
                        If h = 0 Then h = 1 ' if value less than scale we use a default of 1
                    Else
                        h = 1 ' if value less than scale we use a default of 1
                    End If
                    ' acumulates value
                    aux(indexSerie) = aux(indexSerie) + h

                    rect = New Rectangle(x11, r.Bottom - aux(indexSerie), w, h)
                    Using gb As New Drawing2D.LinearGradientBrush(rect, colorDarker, colorLighterFill, LinearGradientMode.Vertical), bp As New Pen(Color.Black, 2)
                        _g.FillRectangle(gb, rect)
                        _g.DrawRectangle(bp, rect)
                    End Using

                    'draw value
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption is centred on the segment, and the segment rectangle is its
                        ' hotspot area.
                        m_vcc.AddCaption(New ValueCaption(x11 + w / 2, CType(CDbl(r.Bottom - aux(indexSerie) + h / 2), Integer), rect, Math.Abs(v)))
                    End If
                    x11 = x11 + doubleW

                Catch ex As Exception
                    ' Advancing x11 on failure keeps the following bars of this series in their
                    ' own slots.
                    x11 = x11 + doubleW
                    MessageBox.Show(ex.ToString)
                End Try
            Next v
        Next x
    End Sub

    ''' <summary>
    ''' Works the same way as m_DrawAcumGraph, except that every segment is scaled by the single
    ''' value m_dblSeriesMaxYAcum instead of a per-position sum. Stack heights therefore compare
    ''' absolute totals across positions rather than each filling the full height.
    ''' </summary>
    Private Sub m_DrawAcumFixedGraph(ByVal r As Rectangle)
        Dim colorLighter As Color
        Dim colorDarkerFill As Color
        Dim colorLighterFill As Color
        Dim colorDarker As Color
        Dim v As Object
        Dim i As Integer
        Dim x As Long
        Dim indexSerie As Long
        Dim h As Long
        Dim aux() As Long
        Dim x11 As Single
        Dim rect As Rectangle
        Dim w As Single
        Dim doubleW As Single
        Dim sf As New StringFormat

        If m_lngNumX = 0 Then Exit Sub

        'se asume la misma cantidad de elementos para cada serie
        i = UBound(m_arrSeries)

        doubleW = CSng(r.Width / m_lngNumX)
        w = doubleW * 0.75
        'format for symbols
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        'Draw shadow
        If m_blnShadow Then
            'reset counter
            ReDim aux(m_lngNumX)
            For x = 0 To i
                'calculates positions of rectangle
                x11 = r.Left + doubleW * 0.125
                'get color
                m_CalculateColorRamp(x, colorDarker, colorLighterFill, colorLighter, colorDarkerFill, True)

                'for each item of a sub-array
                indexSerie = -1
                For Each v In m_arrSeries(x)
                    Try
                        indexSerie += 1
                        'calculate height
                        If Me.m_dblSeriesMaxYAcum <> 0 Then
                            ' For example, with v = 30, m_dblSeriesMaxYAcum = 150 and r.Height =
                            ' 300, h is 60. A zero scale falls back to 1-pixel segments.
                            h = Math.Abs(v) / m_dblSeriesMaxYAcum * r.Height
                            If h = 0 Then h = 1 ' if value less than scale we use a default of 1
                        Else
                            h = 1 ' if value less than scale we use a default of 1
                        End If
                        ' acumulates value
                        aux(indexSerie) = aux(indexSerie) + h

                        rect = New Rectangle(x11, r.Bottom - aux(indexSerie), w, h)
                        'draw shadow rectangle
                        Me.m_DrawRectShadow(rect, colorDarker, colorLighterFill)
                        x11 = x11 + doubleW
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                Next v
            Next x
        End If

        'reset counter
        ReDim aux(m_lngNumX)
        For x = 0 To i
            'calculates positions of rectangle
            x11 = r.Left + doubleW * 0.125
            'get color
            m_CalculateColorRamp(x, colorDarker, colorLighterFill, colorLighter, colorDarkerFill, True)

            'for each item of a sub-array
            indexSerie = -1
            For Each v In m_arrSeries(x)
                Try
                    indexSerie += 1
                    'calculate height
                    If Me.m_dblSeriesMaxYAcum <> 0 Then
                        h = Math.Abs(v) / m_dblSeriesMaxYAcum * r.Height
                        If h = 0 Then h = 1 ' if value less than scale we use a default of 1
                    Else
                        h = 1 ' if value less than scale we use a default of 1
                    End If
                    ' acumulates value
                    aux(indexSerie) = aux(indexSerie) + h

                    rect = New Rectangle(x11, r.Bottom - aux(indexSerie), w, h)
                    _g.FillRectangle(New Drawing2D.LinearGradientBrush(rect, colorDarker, colorLighterFill, LinearGradientMode.Vertical), rect)
                    _g.DrawRectangle(New Pen(Color.Black, 2), rect)

                    'draw value
                    If m_blnShowValues Or m_blnHotSpots Then
                        m_vcc.AddCaption(New ValueCaption(x11 + w / 2, CType(CDbl(r.Bottom - aux(indexSerie) + h / 2), Integer), rect, Math.Abs(v)))
                    End If
                    x11 = x11 + doubleW

                Catch ex As Exception
                    x11 = x11 + doubleW
                    MessageBox.Show(ex.ToString)
                End Try
            Next v
        Next x
    End Sub


    ''' <summary>
    ''' Joins each series' consecutive values with line segments in the series colour and line
    ''' style. Points are drawn optionally in a second pass.
    ''' </summary>
    Private Sub m_DrawLineGraph(ByVal r As Rectangle)
        Dim v As Object
        Dim i As Long
        Dim y As Long
        Dim x As Long
        Dim y0 As Long
        Dim y1 As Long
        Dim xPos As Single
        Dim dx As Single
        Dim sf As New StringFormat
        Dim cpen As Pen
        Dim blnPrev As Boolean

        If m_lngNumX = 0 Then Exit Sub

        'se asume la misma cantidad de puntos para cada serie
        i = UBound(m_arrSeries)
        dx = 0
        ' With a single position dx stays 0, so every value lands at r.Left. Otherwise points sit
        ' at slot centres, dx apart, starting half a slot in.
        If m_lngNumX > 1 Then dx = CSng(r.Width / m_lngNumX)

        y1 = r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        For x = 0 To i
            xPos = r.Left + dx / 2
            ' blnPrev stays False until this series has a previous point, so no segment is drawn to
            ' the first point.
            y0 = -1
            blnPrev = False
            For Each v In m_arrSeries(x) ' each item of a sub-array
                Try
                    ' y is the height above r.Bottom, because y1 minus the middle term equals
                    ' r.Bottom. The point is therefore drawn at y1 - y.
                    y = (v - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                    If blnPrev Then
                        cpen = New Pen(m_arrSeriesColor(x))
                        cpen.DashStyle = m_arrSeriesLineStyle(x).DashStyle
                        cpen.Width = m_arrSeriesLineStyle(x).Width
                        ' The segment runs from the previous point, one slot to the left, to the
                        ' current point.
                        _g.drawLine(cpen, CInt(xPos - dx), y1 - y0, xPos, y1 - y)
                        cpen.Dispose()
                    End If

                    If m_blnShowValues Or m_blnHotSpots Then
                        ' When the value rose (or for the first point, where y0 is -1), the label
                        ' goes 10 pixels above the point. Otherwise it goes 15 pixels below, so it
                        ' tends to keep off the line.
                        If y0 < y Then
                            m_vcc.AddCaption(New ValueCaption(xPos, y1 - y - 10, v, xPos, y1 - y))
                        Else
                            m_vcc.AddCaption(New ValueCaption(xPos, y1 - y + 15, v, xPos, y1 - y))
                        End If

                    End If
                    y0 = y
                    blnPrev = True
                    xPos = xPos + dx
                Catch ex As Exception
                    xPos = xPos + dx
                    ' After a bad value the next good value starts a new segment, so the line
                    ' breaks rather than bridging the gap.
                    blnPrev = False
                End Try
            Next v
        Next x

        ' Points are drawn after all the lines so that markers sit on top of every series'
        ' segments.
        If m_blnShowPoints Then
            For x = 0 To i
                xPos = r.Left + dx / 2
                For Each v In m_arrSeries(x) ' each item of a sub-array
                    Try
                        y = (v - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

                        m_DrawPoint(xPos, y1 - y, m_arrSeriesColor(x))
                        xPos = xPos + dx
                    Catch ex As Exception
                        ' Advancing on failure keeps later points aligned with their slots.
                        xPos = xPos + dx
                    End Try
                Next v
            Next x
        End If

    End Sub

#End Region

End Class
