' Draws two chart kinds for the control: a circular dial gauge for one series, and a horizontal
' Gantt chart covering every series. Both paint through the shared _g graphics wrapper. When
' hotspots (or, for Gantt, value display) are on, both register ValueCaption entries in m_vcc for
' later hit-testing. The gauge maps values onto a 270-degree arc starting at 135 degrees, reading
' per-series arrays such as min, range, divider count, range colors and pen styles by seriesIndex.
' The Gantt chart makes two passes over the same rows, shadows first and then gradient bars with
' progress strips, and finally overlays a line for the configured today date.
Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable


    'Graph series
    'Graph series labels
    'Number of series
    'Show values

    'Shadow
    'Values numeric format for charts with data series
    'Surface or lines for line graph
    'Axis titles font
    'Axis values font
    'Axis color
    'Hotspots
    'Charts captions

    'Custom graphics context for double buffering

    'Lowest date
    'Highest date
#Region "Private methods"
#Region "Graph classes"
#Region "All"
#Region "LINE / BAR"


    ''' <summary>
    ''' Draws the gauge for series seriesIndex inside r: an optional title strip, a square dial
    ''' centered in what remains, colored range slices, labelled ticks, one needle per value and a
    ''' central hub. Any exception is swallowed, so a failure part-way leaves the gauge partly
    ''' drawn.
    ''' </summary>
    Private Sub m_DrawGaugeGraph(ByVal r As Rectangle, ByVal seriesIndex As Integer)
        Try

            'Titolo
            If m_GaugeTitles IsNot Nothing Then
                ' Having fewer titles than series is allowed; a series without a title just keeps
                ' the full rectangle.
                If UBound(m_GaugeTitles) >= seriesIndex Then
                    Dim titleSize As System.Drawing.SizeF = _g.MeasureString(m_GaugeTitles(seriesIndex), m_GaugeTitlesFont)
                    Dim h As Integer = CInt(titleSize.Height)
                    Dim titleBackFormat As New System.Drawing.StringFormat
                    titleBackFormat.Alignment = StringAlignment.Center
                    titleBackFormat.LineAlignment = StringAlignment.Center
                    Dim titleRect As New System.Drawing.Rectangle(r.Left, r.Top, r.Width, h)
                    _g.DrawString(m_GaugeTitles(seriesIndex), m_GaugeTitlesFont, m_brushBlack, titleRect, titleBackFormat)
                    ' Removes the title height plus a 5 px gap from the top. Example: a 200 px
                    ' tall r with a 16 px title becomes 179 px tall, starting 21 px lower.
                    r = New System.Drawing.Rectangle(r.X, r.Y + h + 5, r.Width, r.Height - h - 5)
                End If
            End If
            'Nuova posizione all'interno del rettangolo
            If r.Width > r.Height Then
                ' Keeps a square whose side is the shorter dimension, centered on the longer one.
                ' Example: 300x200 gives left + 150 - 100 = left + 50 and a 200x200 square.
                r = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2), r.Top, r.Height, r.Height)
            Else
                r = New Rectangle(r.Left, CInt(r.Top + r.Height / 2 - r.Width / 2), r.Width, r.Width)
            End If
            'Calcolo colori ramp per cornice gauge
            Dim randColorFrom As System.Drawing.Color
            Dim randColorTo As System.Drawing.Color
            Dim randColorBack As System.Drawing.Color
            Dim shadowColor As System.Drawing.Color
            Dim _MultiFactor As Double = 0.05
            Dim gaugeColor = m_GaugeBackStyle(seriesIndex).Color
            ' randColorFrom, randColorBack and shadowColor are set only through this call here,
            ' and the dial gradient and shadow below read them.
            m_CalculateColorRampFromColor(gaugeColor, randColorFrom, randColorBack, shadowColor, randColorTo, True)
            'Shadow
            Dim rectShadow As Rectangle
            If m_blnShadow Then
                ' The shadow is the dial ellipse shifted 5 px right and down. It is drawn first so
                ' the dial covers it except for the offset crescent.
                rectShadow = Rectangle.FromLTRB(r.Left + 5, r.Top + 5, r.Right + 5, r.Bottom + 5)
                _g.FillEllipse(New System.Drawing.SolidBrush(shadowColor), rectShadow)
            End If
            'Cornice
            Dim pathBack As New System.Drawing.Drawing2D.GraphicsPath
            pathBack.AddEllipse(r)
            Dim brushBack As New System.Drawing.Drawing2D.PathGradientBrush(pathBack)
            ' Puts the gradient center at the upper-left quarter, giving a lit-sphere look instead
            ' of a centered glow.
            brushBack.CenterPoint = New System.Drawing.PointF(CSng(r.Left + r.Width / 4), CSng(r.Top + r.Height / 4))
            brushBack.SurroundColors = New Color() {randColorFrom}
            brushBack.CenterColor = randColorBack
            _g.FillBubble(brushBack, r)
            _g.DrawEllipse(m_GaugeBorderStyle(seriesIndex), r)
            'Slices
            If m_GaugeRangeColors IsNot Nothing Then
                If UBound(m_GaugeRangeColors) >= seriesIndex Then
                    ' GDI+ angles run clockwise from the positive x axis, so 135 is the lower-left
                    ' and a full 270-degree sweep ends at the lower-right (45), leaving the bottom
                    ' gap open.
                    Dim startAngle As Single = 135
                    ' c1 and c2 are the diameter of the hub hole, so each slice is a ring segment
                    ' from the hub out to the inset edge.
                    Dim c1 As Integer = CInt(m_GaugeCentralCircleRadius(seriesIndex) * r.Width)
                    Dim c2 As Integer = CInt(m_GaugeCentralCircleRadius(seriesIndex) * r.Height)
                    Dim i As Integer
                    For i = 1 To m_GaugeRangeColors(seriesIndex).Count
                        Dim fromV As Double = m_GaugeRangeColors(seriesIndex)(i - 1)(0)
                        Dim toV As Double = m_GaugeRangeColors(seriesIndex)(i - 1)(1)
                        Dim SliceColor As System.Drawing.Color = CType(m_GaugeRangeColors(seriesIndex)(i - 1)(2), Color)
                        ' The sweep is proportional to the slice span over the gauge range.
                        ' Example: range 100 and a slice from 20 to 50 gives 30 * 270 / 100 = 81
                        ' degrees. Slices are laid end to end in list order, so only the span
                        ' matters, not where fromV lies.
                        Dim sweepAngle As Single = CType(Math.Abs(toV - fromV) * 270 / m_GaugesRange(seriesIndex), Single)
                        Dim oldr As Rectangle = r
                        ' Insets the arc by 5% of the size (2.5% per side) so slices sit inside
                        ' the border. r is restored from oldr after each slice, so the inset never
                        ' accumulates.
                        r = New Rectangle(CInt(r.X + r.Width * _MultiFactor / 2), CInt(r.Y + r.Height * _MultiFactor / 2), CInt(r.Width * (1 - _MultiFactor)), CInt(r.Height * (1 - _MultiFactor)))
                        Dim path As New System.Drawing.Drawing2D.GraphicsPath
                        path.AddArc(r, startAngle, sweepAngle)
                        Dim sliceCircleRect As New Rectangle(CInt(r.Left + r.Width / 2 - c1 / 2), CInt(r.Top + r.Height / 2 - c2 / 2), CInt(c1), CInt(c2))
                        ' Traces the inner arc backwards so the outer arc, the inner arc and
                        ' CloseFigure form one closed ring segment.
                        path.AddArc(sliceCircleRect, startAngle + sweepAngle, -sweepAngle)
                        path.CloseFigure()
                        Using sliceBrush As New System.Drawing.SolidBrush(SliceColor)
                            _g.g.FillPath(sliceBrush, path)
                        End Using
                        path.Dispose()
                        r = oldr
                        startAngle = startAngle + sweepAngle
                    Next
                End If
            End If
            'Dividers
            If m_GaugesDividersCount(seriesIndex) > 1 Then
                Dim worldAngle As Double = 135 * Math.PI / 180
                ' Splits 270 degrees into count - 1 equal steps. Example: 11 dividers give 27
                ' degrees per step, with labels at min + range * i / 10.
                Dim _AngleDividers As Double = (180 + 90) * Math.PI / 180
                _AngleDividers /= (m_GaugesDividersCount(seriesIndex) - 1)
                Dim x1 As Integer
                Dim x2 As Integer
                Dim y1 As Integer
                Dim y2 As Integer
                Dim v As Double
                Dim i As Integer
                For i = 0 To m_GaugesDividersCount(seriesIndex) - 1
                    'Big dividers
                    'First point
                    x1 = CInt(r.Left + r.Width / 2 + Math.Cos(worldAngle) * (r.Width / 2) * 0.8)
                    y1 = CInt(r.Top + r.Height / 2 + Math.Sin(worldAngle) * (r.Height / 2) * 0.8)
                    'Second point
                    'Label
                    v = m_GaugesMin(seriesIndex) + m_GaugesRange(seriesIndex) * i / (m_GaugesDividersCount(seriesIndex) - 1)
                    Dim vs As String = v.ToString(Me.m_GaugesNumericFormat(seriesIndex))
                    Dim mx As SizeF = _g.MeasureString(vs, m_YAxisValuesFont)
                    ' On the right half the label is moved left by its width, and on the lower
                    ' half it is moved up by its height, so the text extends toward the center
                    ' rather than over the rim.
                    If x1 > r.Left + r.Width / 2 Then
                        x1 = CInt(x1 - mx.Width)
                    End If
                    If y1 > r.Top + r.Height / 2 Then
                        y1 = CInt(y1 - mx.Height)
                    End If
                    _g.DrawString(vs, m_YAxisValuesFont, New SolidBrush(m_YAxisColor), x1, y1)
                    ' A big tick runs from 81% to 95% of the radius, just outside the label
                    ' anchor.
                    x1 = CInt(r.Left + r.Width / 2 + Math.Cos(worldAngle) * (r.Width / 2) * 0.81)
                    y1 = CInt(r.Top + r.Height / 2 + Math.Sin(worldAngle) * (r.Height / 2) * 0.81)
                    x2 = CInt(r.Left + r.Width / 2 + Math.Cos(worldAngle) * (r.Width / 2) * 0.95)
                    y2 = CInt(r.Top + r.Height / 2 + Math.Sin(worldAngle) * (r.Height / 2) * 0.95)
                    _g.DrawLine(m_GaugeBigTickStyle(seriesIndex), x1, y1, x2, y2)
                    'Small dividers
                    If i < m_GaugesDividersCount(seriesIndex) - 1 Then
                        'First point
                        x1 = CInt(r.Left + r.Width / 2 + Math.Cos(worldAngle + _AngleDividers / 2) * (r.Width / 2) * 0.85)
                        y1 = CInt(r.Top + r.Height / 2 + Math.Sin(worldAngle + _AngleDividers / 2) * (r.Height / 2) * 0.85)
                        'Second point
                        x2 = CInt(r.Left + r.Width / 2 + Math.Cos(worldAngle + _AngleDividers / 2) * (r.Width / 2) * 0.95)
                        y2 = CInt(r.Top + r.Height / 2 + Math.Sin(worldAngle + _AngleDividers / 2) * (r.Height / 2) * 0.95)
                        _g.DrawLine(m_GaugeSmallTickStyle(seriesIndex), x1, y1, x2, y2)
                    End If
                    'Next point
                    worldAngle += _AngleDividers
                Next
                'Series current values
                Dim enumVal As IEnumerator = m_arrSeries(seriesIndex).GetEnumerator
                ' The cloned pen, recolored to the gauge back color, draws a copy 1 px down-right
                ' before the real needle, as a soft shadow.
                Dim p As Pen = m_GaugeNeedleStyle(seriesIndex).Clone
                Dim d As Integer = -1
                p.Color = m_GaugeBackStyle(seriesIndex).Color
                While enumVal.MoveNext
                    d += 1
                    ' Angle in radians = 135 degrees + (value - min) * 270 degrees / range.
                    ' Example: min 0, range 100, value 50 gives 270 degrees, where cos is 0 and
                    ' sin is -1, so the needle points straight up. Values are not clamped, so an
                    ' out-of-range value points into the gap.
                    v = CType(135 * Math.PI / 180 + (enumVal.Current - m_GaugesMin(seriesIndex)) * (270 * Math.PI / 180) / m_GaugesRange(seriesIndex), Double)
                    ' The needle starts at the hub edge, since the hub factor is used as a radius
                    ' fraction here, and ends at 80%, inside the labels.
                    x1 = CInt(r.Left + r.Width / 2 + Math.Cos(v) * (r.Width / 2) * m_GaugeCentralCircleRadius(seriesIndex))
                    y1 = CInt(r.Top + r.Height / 2 + Math.Sin(v) * (r.Height / 2) * m_GaugeCentralCircleRadius(seriesIndex))
                    x2 = CInt(r.Left + r.Width / 2 + Math.Cos(v) * (r.Width / 2) * 0.8)
                    y2 = CInt(r.Top + r.Height / 2 + Math.Sin(v) * (r.Height / 2) * 0.8)
                    _g.DrawLine(p, x1 + 1, y1 + 1, x2 + 1, y2 + 1)
                    _g.DrawLine(m_GaugeNeedleStyle(seriesIndex), x1, y1, x2, y2)
                    If m_blnHotSpots Then
                        ' d is the zero-based position of the value in the series. The hotspot is
                        ' placed at the needle tip.
                        Dim _vcc As New ValueCaption(seriesIndex, d, CSng(x2), CSng(y2), CType(enumVal.Current, Double))
                        m_vcc.AddCaption(_vcc)
                    End If
                End While
            End If
            'Central circle
            Dim circlerect As New Rectangle(CInt(r.Left + r.Width / 2 - r.Width * m_GaugeCentralCircleRadius(seriesIndex) / 2), CInt(r.Top + r.Height / 2 - r.Height * m_GaugeCentralCircleRadius(seriesIndex) / 2), CInt(r.Width * m_GaugeCentralCircleRadius(seriesIndex)), CInt(r.Height * m_GaugeCentralCircleRadius(seriesIndex)))
            'Calcolo colori ramp per ampolla di sfondo
            m_CalculateColorRampFromColor(m_GaugeCentralCircleBackStyle(seriesIndex).Color, randColorFrom, randColorBack, shadowColor, randColorTo, True)
            Dim pathBack2 As New System.Drawing.Drawing2D.GraphicsPath
            pathBack2.AddEllipse(circlerect)
            Dim brushBack2 As New System.Drawing.Drawing2D.PathGradientBrush(pathBack2)
            brushBack2.CenterPoint = New System.Drawing.PointF(CSng(circlerect.Left + circlerect.Width / 4), CSng(circlerect.Top + circlerect.Height / 4))
            brushBack2.SurroundColors = New Color() {randColorFrom}
            brushBack2.CenterColor = randColorBack
            _g.FillBubble(brushBack2, circlerect)
            _g.DrawEllipse(m_GaugeCentralCircleBorderStyle(seriesIndex), circlerect)
        Catch ex As Exception
        End Try
    End Sub
#End Region 'LINE / BAR / PIE
#End Region 'All
#Region "GANTT"
    ''' <summary>
    ''' Draws a Gantt chart in r. Every series item is an array of triples (start date, end date,
    ''' completion fraction) and takes its own row. Rows are counted across all series and sized
    ''' from the legend item count.
    ''' </summary>
    Private Sub m_DrawGanttGraph(ByVal r As Rectangle)
        Dim c1 As Color
        Dim c2 As Color
        Dim c3 As Color
        Dim c4 As Color
        Dim i As Integer
        Dim res As Long
        Dim k As Integer
        Dim it As IEnumerator
        Dim hi As Double
        Dim dx1 As Double
        Dim wi As Double
        Dim sw As Double
        Dim current As Integer
        Dim currFromTicks As Double
        Dim currToticks As Double
        Dim rectElem As Rectangle
        Dim rectBack As Rectangle
        Dim _vcc As ValueCaption
        ' The X axis span in ticks; every date is placed as its offset from m_XAxisMinDateTime
        ' divided by this span.
        Dim totTicks As Long = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks
        Dim _MultiFactor As Double = 0.1
        If m_lngNumX = 0 Then
            Exit Sub
        End If
        Dim j As Integer
        j = UBound(m_arrSeries)
        'LIMITE DEL GRAFICO
        res = m_arrItemsLegend.Length
        'Calcola l'altezza di ogni serie
        Dim dh As Double = CType(r.Height / res, Double)
        Dim rowPadding As Double = dh * _MultiFactor
        Dim currR As Integer = 0
        'Draw each rectangle with gradient
        For k = 0 To j
            current = 0
            it = m_arrSeries(k).GetEnumerator
            While it.MoveNext
                Try
                    ' A non-array item ends the whole method, not just the current series, so
                    ' later rows are left undrawn.
                    If Not IsArray(it.Current) Then
                        Exit Sub
                    Else
                        ' Step 3 walks the triples: index i is the start, i + 1 the end, and i + 2
                        ' the completion fraction.
                        For i = 0 To UBound(it.Current) Step 3
                            'Colors
                            m_CalculateColorRampFromItem(k, current, c1, c3, c2, c4, True, 0.2)
                            'Origini ed estremi dei rettangoli
                            hi = r.Top + currR * dh
                            ' Example: an axis spanning 30 days, a width of 600 and a start 10
                            ' days after the minimum give 10 / 30 * 600 = 200 px from r.Left.
                            currFromTicks = (it.Current(i).Ticks - m_XAxisMinDateTime.Ticks) / totTicks * r.Width + r.Left
                            currToticks = (it.Current(i + 1).Ticks - m_XAxisMinDateTime.Ticks) / totTicks * r.Width + r.Left
                            'Size minima di 1 px
                            If currToticks <= currFromTicks Then
                                currToticks = currFromTicks + 1
                            ElseIf currToticks < currFromTicks + 1 Then
                                currToticks += 1
                            End If
                            rectElem = New Rectangle(CInt(currFromTicks), CInt(hi + rowPadding), CInt(currToticks - currFromTicks), CInt(dh - rowPadding * 2))
                            'Draw basic shadow rectangle (gradient)
                            m_DrawRectShadow(rectElem, c2, c4)
                        Next
                    End If
                Catch ex As Exception
                Finally
                    ' The counters advance in Finally, so an item that throws still uses up its
                    ' row and the rows after it stay aligned. current is the item index within the
                    ' series, and currR is the global row.
                    current += 1
                    currR += 1
                End Try
            End While
        Next

        'Then draw the main gradient transparent
        currR = 0
        For k = 0 To j
            current = 0
            it = m_arrSeries(k).GetEnumerator
            While it.MoveNext
                Try
                    If Not IsArray(it.Current) Then
                        Exit Sub
                    Else
                        For i = 0 To UBound(it.Current) Step 3
                            'Colors
                            m_CalculateColorRampFromItem(k, current, c1, c3, c2, c4, True, 0.2)
                            'Origini ed estremi dei rettangoli
                            hi = r.Top + currR * dh
                            currFromTicks = (it.Current(i).Ticks - m_XAxisMinDateTime.Ticks) / totTicks * r.Width + r.Left
                            currToticks = (it.Current(i + 1).Ticks - m_XAxisMinDateTime.Ticks) / totTicks * r.Width + r.Left
                            'Size minima di 1 px
                            If currToticks <= currFromTicks Then
                                currToticks = currFromTicks + 1
                            ElseIf currToticks < currFromTicks + 1 Then
                                currToticks += 1
                            End If
                            rectElem = New Rectangle(CInt(currFromTicks), CInt(hi + rowPadding), CInt(currToticks - currFromTicks), CInt(dh - rowPadding * 2))
                            Using barBrush As New System.Drawing.Drawing2D.LinearGradientBrush(rectElem, c1, c3, LinearGradientMode.Horizontal)
                                _g.FillRectangle(barBrush, rectElem)
                            End Using
                            _g.DrawRectangle(m_arrSeriesBorderStyle(k), rectElem)
                            'Per calcolare la lunghezza normalizzata della barra si esegue:
                            '       la (vera) durata della singola occorrenza item/(la (vera) durata totale)
                            'Il totale della singola occorrenza viene calcolato sommando la durata di ogni item
                            'con lo stesso index
                            sw = Math.Min(it.Current(i + 2), 1)
                            If sw > 0 Then
                                wi = (currToticks - currFromTicks) * sw
                                rectBack = New Rectangle(CInt(currFromTicks), CInt(hi + dh / 2 - rowPadding), CInt(wi), CInt(rowPadding * 2))
                                _g.FillRectangle(m_brushBlack, rectBack)
                            End If
                            If m_blnShowValues Or m_blnHotSpots Then
                                ' The caption sits at the bar center and shows the fraction in the
                                ' values format. The zone rectangle lets hit-testing use the whole
                                ' bar.
                                _vcc = New ValueCaption(k, current, (currFromTicks + currToticks) / 2, hi + dh / 2, sw.ToString(m_strValuesFormat))
                                _vcc.AddZoneRectangle(rectElem)
                                m_vcc.AddCaption(_vcc)
                            End If
                            If m_caption IsNot Nothing Then
                                ' When the current caption point falls inside this bar, the
                                ' caption text becomes the legend name, the start date in short
                                ' format, the end date in the hotspot format and the fraction as a
                                ' whole percent.
                                If rectElem.Contains(CInt(m_caption.X), CInt(m_caption.Y)) Then
                                    Dim captionText As String = m_arrItemsLegend(currR) & _
                                        ": " & CType(it.Current(i), Date).ToString("d") & _
                                        "-" & CType(it.Current(i + 1), Date).ToString(m_HotSpotDateTimeFormat) & _
                                        " (" & sw.ToString("p0") & ")"
                                    m_caption.Caption = captionText
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                Finally
                    current += 1
                    currR += 1
                End Try
            End While
        Next

        'Cacolo posizione della retta del giorno di oggi
        If m_GanttTodayDate >= m_XAxisMinDateTime And m_GanttTodayDate <= m_XAxisMaxDateTime Then
            dx1 = (m_GanttTodayDate.Ticks - m_XAxisMinDateTime.Ticks) / totTicks * r.Width + r.Left
            'Draw surface?
            If m_blnSurface Then
                ' With surface enabled, the area from the left edge up to today is shaded.
                Dim rf As New RectangleF(r.Left, r.Top, CSng(dx1 - r.Left), r.Height)
                _g.FillRectangle(m_SurfaceBrushStyle, rf)
            End If
            Using todayPen As New Pen(Color.Black, 2)
                _g.DrawLine(todayPen, CSng(dx1), r.Top, CSng(dx1), r.Bottom)
            End Using
            'Now write the today date
            Dim fx As New System.Drawing.StringFormat
            fx.FormatFlags = StringFormatFlags.DirectionVertical
            Dim szLab As SizeF = _g.MeasureString(m_GanttTodayLabel, m_YAxisTitleFont)
            ' The label box sits just left of the today line, with 10 px of extra room.
            Dim rLab As New RectangleF(CSng(dx1 - szLab.Height - 10), r.Top, szLab.Width + 10, szLab.Height + 10)
            'Modifica per il vertical
            Dim rLab2 As System.Drawing.RectangleF = rLab
            ' Moves the origin to the label box, turns it by 180 degrees and shifts it back. With
            ' DirectionVertical this makes the label read bottom to top, drawn in the swapped-size
            ' rectangle at the new origin.
            _g.TranslateTransform(rLab2.Left, rLab2.Top)
            _g.RotateTransform(180)
            _g.TranslateTransform(-rLab2.Height, -rLab2.Width)
            rLab2 = New System.Drawing.RectangleF(0, 0, rLab2.Height, rLab2.Width)
            _g.DrawString(m_GanttTodayLabel, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), rLab2, fx)
            ' Returns the transform to identity so the rotation does not affect anything drawn
            ' later on _g.
            _g.ResetTransform()
        End If
    End Sub
#End Region 'GANTT
#End Region 'Graph classes
    'Gauge properties
    'Gauge back
    'Gauge border
    'Gauge central circle

#End Region 'Private methods
    'Series border style
    'Hotspots datetime format
    'Today date

    'Gauge ranges

End Class
