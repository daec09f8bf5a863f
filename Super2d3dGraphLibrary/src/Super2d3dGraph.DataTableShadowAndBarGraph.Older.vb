' Lays out and paints the data table shown below a chart, and paints drop shadows and vertical bar
' charts, all onto the shared Graphics _g. Three pairs of width helpers each measure strings for
' one chart and then take the maximum across the charts in m_Charts, or use only this control when
' there is at most one. m_DrawDataTable uses two of those maxima to size its legend column and
' value columns. m_DrawBarGraph runs a shadow pass through m_DrawRectShadow before the bar pass,
' so bars are painted over their shadows. It queues value captions in m_vcc instead of drawing
' them.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)
    ''' </summary>
    <Description("Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)")> _
    Private Function m_intLegendMaxWidthOneChart(ByVal chart As Super2D3dGraph) As Integer
        ' Widths are truncated into Long, and intMaxSize starts at 0, so a chart with no legend
        ' strings yields 0. The choice between item and series legends uses this control's
        ' m_blnItemsLegend, not the flag of the chart passed in.
        Dim i, intSize, intMaxSize As Long

        If m_blnItemsLegend Then
            For i = 0 To UBound(chart.ItemsLegend)
                intSize = _g.MeasureString(chart.m_arrItemsLegend(i), m_LegendFont).Width
                If intSize > intMaxSize Then intMaxSize = intSize
            Next
        Else
            For i = 0 To UBound(chart.SeriesLegend)
                intSize = _g.MeasureString(chart.SeriesLegend(i), m_LegendFont).Width
                If intSize > intMaxSize Then intMaxSize = intSize
            Next
        End If
        Return intMaxSize
    End Function

    ''' <summary>
    ''' The function name doubles as the running maximum and starts at 0. Each chart's width is
    ''' compared against it, so the result is the widest legend string across all composed charts.
    ''' </summary>
    Private Function m_intLegendMaxWidth() As Integer
        Dim intMax, i As Integer

        ' m_Charts is indexed from 1, and a single chart (or none) falls back to measuring this
        ' control itself.
        If m_Charts.Count > 1 Then
            For i = 1 To m_Charts.Count
                intMax = m_intLegendMaxWidthOneChart(CType(m_Charts.Item(i), Super2D3dGraph))
                If intMax > m_intLegendMaxWidth Then m_intLegendMaxWidth = intMax
            Next
        Else
            m_intLegendMaxWidth = m_intLegendMaxWidthOneChart(Me)
        End If

    End Function


    ''' <summary>
    ''' Calcula el ancho máximo de los items en el datatable (composición)
    ''' </summary>
    <Description("Calcula el ancho máximo de los items en el datatable (composición)")> _
    Private Function m_intDatatableItemsMaxWidthOneChart(ByVal chart As Super2D3dGraph) As Integer
        ' Item labels become column headers and formatted values fill the cells, so a column must
        ' fit whichever is widest. Only the extreme values SeriesMaxY and SeriesMinY are measured,
        ' not every value.
        Dim i, intSize, intMaxSize As Long
        Dim objSize As SizeF

        If m_blnItemsLegend Then
            For i = 0 To UBound(chart.ItemsLegend)
                objSize = _g.MeasureString(chart.m_arrItemsLegend(i), m_DataTableFont)
                intSize = objSize.Width
                If intSize > intMaxSize Then intMaxSize = intSize
            Next
        End If
        ' A value such as -12345.6 is often wider than the maximum, which is why both extremes are
        ' checked after the labels.
        intMaxSize = Math.Max(intMaxSize, _g.MeasureString(chart.SeriesMaxY.ToString(m_strValuesFormat), m_DataTableFont).Width)
        intMaxSize = Math.Max(intMaxSize, _g.MeasureString(chart.SeriesMinY.ToString(m_strValuesFormat), m_DataTableFont).Width)
        Return intMaxSize
    End Function

    ''' <summary>
    ''' Follows the same accumulate-into-function-name pattern as m_intLegendMaxWidth, using the
    ''' data table font and item or value widths.
    ''' </summary>
    Private Function m_intDataTableItemsMaxWidth() As Integer
        Dim intMax, i As Integer

        If m_Charts.Count > 1 Then
            For i = 1 To m_Charts.Count
                intMax = m_intDatatableItemsMaxWidthOneChart(CType(m_Charts.Item(i), Super2D3dGraph))
                If intMax > m_intDataTableItemsMaxWidth Then m_intDataTableItemsMaxWidth = intMax
            Next
        Else
            m_intDataTableItemsMaxWidth = m_intDatatableItemsMaxWidthOneChart(Me)
        End If

    End Function

    ''' <summary>
    ''' Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)
    ''' </summary>
    <Description("Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)")> _
    Private Function m_intDatatableLegendMaxWidthOneChart(ByVal chart As Super2D3dGraph) As Integer
        ' Measures only series names, which are the row labels of the data table, using the data
        ' table font. An empty array returns 0.
        Dim i, intSize, intMaxSize As Long

        For i = 0 To UBound(chart.SeriesLegend)
            intSize = _g.MeasureString(chart.SeriesLegend(i), m_DataTableFont).Width
            If intSize > intMaxSize Then intMaxSize = intSize
        Next
        Return intMaxSize
    End Function

    ''' <summary>
    ''' Takes the widest series name across all composed charts and sizes the optional legend column
    ''' of the table from it.
    ''' </summary>
    Private Function m_intDatatableLegendMaxWidth() As Integer
        Dim intMax, i As Integer

        If m_Charts.Count > 1 Then
            For i = 1 To m_Charts.Count
                intMax = m_intDatatableLegendMaxWidthOneChart(CType(m_Charts.Item(i), Super2D3dGraph))
                If intMax > m_intDatatableLegendMaxWidth Then m_intDatatableLegendMaxWidth = intMax
            Next
        Else
            m_intDatatableLegendMaxWidth = m_intDatatableLegendMaxWidthOneChart(Me)
        End If

    End Function

    ''' <summary>
    ''' Draws, in order: the caption badge, the table shadow and background, the column dividers, an
    ''' optional header row of item labels, and then one row per series of every chart in m_Charts.
    ''' Each row can hold a colour swatch and a name, followed by one cell per value.
    ''' </summary>
    Private Sub m_DrawDataTable(ByVal r As Rectangle)
        Dim i, j As Long
        Dim intMaxSize, intMaxSize2 As Long
        Dim intHeightSerie As Long
        Dim r2 As Rectangle
        Dim intInicioY As Long
        Dim intInicioX, intWidth As Single
        Dim intTotalWidth As Single
        Dim bln As Boolean
        Dim c As Super2D3dGraph
        Dim intNumSeries As Integer
        Dim f As Font
        Dim intNumItems As Long
        Dim objString As StringFormat
        Dim sf As StringFormat = New StringFormat
        Dim rf As RectangleF
        Dim objFont As Font


        ' With no X points there are no columns, and the width and row-height arithmetic below
        ' would be meaningless.
        If m_lngNumX = 0 Then Exit Sub

        intMaxSize = m_intDataTableItemsMaxWidth()
        intMaxSize2 = m_intDatatableLegendMaxWidth()

        ' A header row is added only when item labels exist and either the items legend is on or
        ' the chart is a pie.
        bln = (m_arrItemsLegend.Length > 0 And (m_blnItemsLegend Or m_blnIsPie()))

        ' The top 30 pixels are reserved for the caption badge, which is drawn inside that band.
        intInicioY = (r.Top + 30)
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        rf = New RectangleF(r.Left, r.Top + 5, r.Width, r.Height)
        'Rectangle caption Datatable
        f = New Font(m_DataTableFont, FontStyle.Bold)
        Dim rs As SizeF
        rs = _g.MeasureString(m_strDataTableCaption, f)
        ' Pads the caption by 10 horizontally and 6 vertically so the rounded badge does not touch
        ' the text. The badge is centred on r and starts 3 above rf.Top.
        rs.Width = rs.Width + 10
        rs.Height = rs.Height + 6

        Dim rr As RoundedRectangle
        rr = New RoundedRectangle(_g, New RectangleF(rf.Left + (rf.Width / 2) - (rs.Width / 2), rf.Top - 3, rs.Width, rs.Height), 0.5)
        rr.Render(Color.Black, m_DataTableBackColor)

        _g.DrawString(m_strDataTableCaption, f, New SolidBrush(m_DataTableColor), rr.RECT, sf)

        'Fin Caption

        objString = New StringFormat
        objString.Alignment = m_ValuesAlignment
        objString.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center

        ' Each value column is the widest label or extreme value plus 10 pixels of padding.
        intWidth = intMaxSize + 10
        intNumSeries = m_intNumSeries()

        ' The height below the caption band is split evenly among the rows. For example, r.Height
        ' 230 with 3 series and a header gives (230-30)/4 = 50 per row.
        If bln Then
            intHeightSerie = (r.Height - 30) / (intNumSeries + 1)
        Else
            intHeightSerie = (r.Height - 30) / intNumSeries
        End If

        If m_blnIsPie() Then
            ' In pie mode each header cell also holds a square swatch of side intHeightSerie-10,
            ' so the column widens by that amount.
            intWidth += intHeightSerie - 10
        End If

        ' The legend column is 15 padding plus the widest series name plus one row height for the
        ' swatch. For example, 6 columns of 50 and a name width of 60 give 300+15+60+50 = 425.
        intTotalWidth = intWidth * m_lngNumX
        If m_blnShowLegendInDatatable Then intTotalWidth += 15 + intMaxSize2 + intHeightSerie

        ' Centres the table in r. For example, r.Left 0 and r.Width 600 give 300-212.5 = 87.5. The
        ' left edge is then clamped so it never starts inside the left margin.
        intInicioX = (r.Left + r.Width / 2) - (intTotalWidth / 2)

        If intInicioX < m_intMarginLeft Then intInicioX = m_intMarginLeft

        'Sombra del datatable
        Dim rectTmp As Rectangle
        ' The shadow is the same rectangle shifted 3 pixels right and down and painted in
        ' translucent brown before the background, so only its offset edges stay visible.
        rectTmp = Rectangle.FromLTRB(intInicioX + 3, intInicioY + 3, _
                               intInicioX + (intTotalWidth) + 3, r.Bottom + 3)
        _g.FillRectangle(New SolidBrush(Color.FromArgb(100, Color.Brown)), rectTmp)

        'Datatable propiamente dicho

        rectTmp = Rectangle.FromLTRB(intInicioX, intInicioY, _
                              intInicioX + (intTotalWidth), r.Bottom)

        _g.FillRectangle(New SolidBrush(m_DataTableBackColor), rectTmp)

        Dim intInicioXPosicionInicial As Single
        ' Keeps the table's left edge, because intInicioX is moved along the columns and must be
        ' reset for every row.
        intInicioXPosicionInicial = intInicioX
        'Draw divider marks 
        If m_blnShowDividerX Then
            ' Dividers start after the legend column, and one is drawn at the left edge of each
            ' value column.
            If m_blnShowLegendInDatatable Then
                intInicioX += 15 + intMaxSize2 + intHeightSerie
            End If
            Dim myPen As New Pen(Color.Black)
            For i = 1 To m_lngNumX
                _g.DrawLine(myPen, CInt(intInicioX), CInt(intInicioY), CInt(intInicioX), r.Bottom)
                intInicioX += intWidth
            Next
        End If
        If bln Then
            intInicioX = intInicioXPosicionInicial
            If m_blnShowLegendInDatatable Then
                intInicioX += 15 + intMaxSize2 + intHeightSerie
            End If
            r2 = New Rectangle(intInicioXPosicionInicial, intInicioY, intTotalWidth, intHeightSerie)
            _g.DrawRectangle(New Pen(Color.Black), r2)
            ' Labels are capped at the number of columns, so extra item labels are not drawn past
            ' the table's right edge.
            intNumItems = Math.Min(CType(UBound(m_arrItemsLegend), Long), m_lngNumX - 1)
            For i = 0 To intNumItems
                If m_blnIsPie() Then
                    r2 = New Rectangle(intInicioX + 5, intInicioY + 5, _
                                       intHeightSerie - 10, intHeightSerie - 10)
                    ' In pie mode item i takes series colour i as its swatch, and items beyond the
                    ' colour array keep only the black outline.
                    If i <= UBound(m_arrSeriesColor) Then
                        _g.FillRectangle(New SolidBrush(m_arrSeriesColor(i)), r2)
                    End If
                    _g.DrawRectangle(New Pen(Color.Black), r2)
                    rf = New RectangleF(intInicioX + _
                           intHeightSerie, intInicioY, _
                           intWidth, intHeightSerie)
                Else
                    sf.Alignment = StringAlignment.Center
                    rf = New RectangleF(intInicioX, intInicioY, _
                          intWidth, intHeightSerie)
                End If

                _g.DrawString(m_arrItemsLegend(i), m_DataTableFont, _
                              New SolidBrush(m_DataTableColor), rf, sf)
                intInicioX += intWidth
            Next

            ' The header consumes one row height, and value rows start below it. sf is set back to
            ' Near alignment for the series names.
            intInicioY += intHeightSerie
            sf.Alignment = StringAlignment.Near
        End If
        Dim r3 As Rectangle
        Dim v As Object
        ' Rows are laid out for every series of every composed chart in sequence, each row one
        ' intHeightSerie below the previous.
        For z As Integer = 1 To m_Charts.Count
            c = CType(m_Charts.Item(z), Super2D3dGraph)
            For j = 0 To UBound(c.Series)

                r2 = New Rectangle(intInicioXPosicionInicial, intInicioY, intTotalWidth, intHeightSerie)
                _g.DrawRectangle(New Pen(Color.Black), r2)

                If m_blnShowLegendInDatatable Then
                    r3 = New Rectangle(intInicioXPosicionInicial + 5, intInicioY + 5, intHeightSerie - 10, intHeightSerie - 10)
                    _g.FillRectangle(New SolidBrush(c.SeriesColor(j)), r3)
                    _g.DrawRectangle(New Pen(Color.Black), r3)

                    rf = New RectangleF(r3.Left + intHeightSerie, intInicioY, r.Width, intHeightSerie)
                    ' A series without a matching legend string still gets its swatch, but no
                    ' name.
                    If j < c.SeriesLegend.Length Then
                        _g.DrawString(c.SeriesLegend(j), m_DataTableFont, _
                                   New SolidBrush(m_DataTableColor), rf, sf)
                    End If
                    ' Value cells start just right of the legend column, matching where the
                    ' dividers were drawn.
                    intInicioX = intInicioXPosicionInicial + 15 + intMaxSize2 + intHeightSerie
                Else
                    intInicioX = intInicioXPosicionInicial
                End If

                For Each v In c.Series(j)

                    rf = New RectangleF(intInicioX, intInicioY, intWidth, intHeightSerie)
                    Dim vDouble As Single
                    ' Array points are reduced to a single figure by chart style: candlestick
                    ' shows element 3 minus element 2, high-low-close shows element 2, high-low
                    ' shows element 1 minus element 0, and any other style shows the last element.
                    If IsArray(v) Then
                        Select Case c.Style
                            Case STYLE2D3D.STYLE2D_CANDLESTICK
                                vDouble = (v(3) - v(2))
                            Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                                vDouble = v(2)
                            Case STYLE2D3D.STYLE2D_HIGHLOW
                                vDouble = v(1) - v(0)
                            Case Else
                                vDouble = v(UBound(v))
                        End Select
                    Else
                        vDouble = v
                    End If
                    Dim s As String = vDouble.ToString(m_strValuesFormat)

                    ' The highest-value test comes first, so when SeriesMaxY equals SeriesMinY and
                    ' both marks are on, the cell is styled as highest. Highlighted cells use a
                    ' filled background, a bold font and a 2-pixel border.
                    If vDouble = c.SeriesMaxY And c.MarkHighest Then
                        Dim r4 As Rectangle
                        r4 = New Rectangle(rf.Left, rf.Top, rf.Width, rf.Height)
                        Using objFill As New SolidBrush(Color.Yellow), objText As New SolidBrush(Color.Blue), objPen As New Pen(Color.Black, 2)
                            _g.FillRectangle(objFill, rf)
                            objFont = New Font(m_DataTableFont, FontStyle.Bold)
                            _g.DrawString(s, objFont, objText, rf, objString)
                            objFont.Dispose()
                            _g.DrawRectangle(objPen, r4)
                        End Using

                    ElseIf vDouble = c.SeriesMinY And c.MarkLowest Then
                        Dim r4 As Rectangle
                        r4 = New Rectangle(rf.Left, rf.Top, rf.Width, rf.Height)
                        Using objFill As New SolidBrush(Color.Red), objText As New SolidBrush(Color.Yellow), objPen As New Pen(Color.Black, 2)
                            _g.FillRectangle(objFill, rf)
                            objFont = New Font(m_DataTableFont, FontStyle.Bold)
                            _g.DrawString(s, objFont, objText, rf, objString)
                            objFont.Dispose()
                            _g.DrawRectangle(objPen, r4)
                        End Using
                    Else
                        _g.DrawString(s, m_DataTableFont, _
                                New SolidBrush(m_DataTableColor), rf, objString)
                    End If
                    ' Each value advances one column, so a series with more values than m_lngNumX
                    ' draws past the table's right edge.
                    intInicioX = intInicioX + intWidth
                Next

                intInicioY += intHeightSerie
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws a translucent shadow for a bar. The rectangle moves right by the offset and up by 0.8
    ''' times the offset. Because it is always shifted upward, the shadow rises behind the bar
    ''' rather than falling below it.
    ''' </summary>
    Private Sub m_DrawRectShadow(ByVal r0 As RectangleF, ByVal c1 As Color, ByVal c2 As Color)
        Dim r As Rectangle
        Dim e As Integer

        r = New Rectangle(r0.Left + m_intShadowOffset, r0.Top - (m_intShadowOffset * 0.8), _
                                       r0.Width, r0.Height)

        ' Without coloured shadows both gradient ends become DimGray, so the shadow is a flat grey
        ' that only fades in alpha.
        If Not m_blnColoredShadows Then
            c1 = Color.DimGray
            c2 = c1
        End If

        ' A larger offset gives a fainter shadow. An offset of 5 gives alpha 108, and any offset
        ' of 32 or more gives alpha 0, which is invisible.
        e = Math.Max(128 - (m_intShadowOffset * 4), 0)

        c1 = Color.FromArgb(e, c1.R, c1.G, c1.B)
        c2 = Color.FromArgb(e, c2.R, c2.G, c2.B)

        If m_blnShadowSmooth Then
            Dim b As PathGradientBrush
            Dim p As GraphicsPath = New GraphicsPath
            Dim cbc As ColorBlend

            p.AddRectangle(r)

            b = New PathGradientBrush(p)

            ' For a PathGradientBrush, position 0 is the path boundary and position 1 is the
            ' centre. The shadow is therefore transparent at its edges, reaches c1 one fifth of
            ' the way in and becomes c2 at the centre.
            cbc = New ColorBlend(3)
            cbc.Colors = {Color.Transparent, c1, c2}
            cbc.Positions = {0, 0.2, 1}
            b.InterpolationColors = cbc

            b.WrapMode = WrapMode.Clamp

            _g.FillBlurredPath(b, p)
            b.Dispose()
            p.Dispose()
        Else
            ' The hard-edged shadow is a simple vertical gradient from c1 at the top to c2 at the
            ' bottom.
            _g.FillRectangle(New LinearGradientBrush(r, c1, c2, LinearGradientMode.Vertical), r)
        End If
    End Sub

    ''' <summary>
    ''' Paints grouped vertical bars, one group per X slot. Each series is placed side by side
    ''' inside the middle 75% of its slot, and bars grow up or down from a baseline set by
    ''' m_dblSeriesMiddleY.
    ''' </summary>
    Private Sub m_DrawBarGraph(ByVal r As Rectangle)
        Dim ci, ci0, c0, c1 As Color
        Dim s, x As Single
        Dim e As IEnumerator
        Dim i, y0, y, lngNumSeries As Long
        Dim r2 As Rectangle
        Dim p As Pen
        Dim sf As StringFormat = New StringFormat

        If m_lngNumX = 0 Then Exit Sub

        lngNumSeries = UBound(m_arrSeries)

        ' For example, r.Width 600 with 6 X points gives 100-pixel slots. With 3 series each bar
        ' is 25 wide: series 0 starts at 12.5 into the slot and series 2 ends at 87.5.
        Dim sngColumnWidth As Single = (r.Width / m_lngNumX)
        s = sngColumnWidth * (0.75 / (lngNumSeries + 1))

        ' The baseline sits middleY/rangeY of the plot height above the bottom, so bars with
        ' positive heights rise above it and bars with negative heights hang below it.
        y0 = (r.Bottom - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' All shadows are painted before any bar, so a neighbouring bar is not covered by a later
        ' series' shadow.
        If m_blnShadow Then
            For i = 0 To lngNumSeries
                x = r.Left + (s * i) + sngColumnWidth * 0.125

                m_CalculateColorRamp(i, c0, c1, ci, ci0, True)

                e = m_arrSeries(i).GetEnumerator

                While e.MoveNext
                    Try
                        ' The bar height is the value's position above the bottom minus the
                        ' baseline's position above the bottom, both scaled to r.Height. A
                        ' negative result means the bar extends below the baseline.
                        y = (((e.Current - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height _
                               - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                        If y < 0 Then
                            r2 = New Rectangle(x, y0, s, -y)
                            ' Colour arguments are swapped for bars below the baseline, so the
                            ' gradient runs the other way.
                            m_DrawRectShadow(r2, ci0, ci)

                        Else
                            ' A zero-height bar is drawn 1 pixel tall, so the point stays visible.
                            If y = 0 Then y = 1
                            r2 = New Rectangle(x, y0 - y, s, y)
                            m_DrawRectShadow(r2, ci, ci0)
                        End If
                        ' Any failure converting or placing a value still advances x by one slot,
                        ' so later values stay in their own columns.
                        x += sngColumnWidth
                    Catch ex As Exception
                        x += sngColumnWidth
                    End Try
                End While
            Next
        End If

        p = New Pen(Color.Black, 2)

        For i = 0 To lngNumSeries
            x = r.Left + (s * i) + sngColumnWidth * 0.125

            m_CalculateColorRamp(i, c0, c1, ci, ci0, True)

            e = m_arrSeries(i).GetEnumerator

            While e.MoveNext
                Try
                    y = (((e.Current - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height _
                           - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    If y < 0 Then
                        r2 = New Rectangle(x, y0, s, -y)
                        _g.FillRectangle(New LinearGradientBrush(r2, c1, c0, LinearGradientMode.Vertical), r2)
                    Else
                        If y = 0 Then y = 1
                        r2 = New Rectangle(x, y0 - y, s, y)
                        _g.FillRectangle(New LinearGradientBrush(r2, c0, c1, LinearGradientMode.Vertical), r2)
                    End If

                    ' Bars 5 pixels wide or less get no outline, because a 2-pixel border would
                    ' hide their fill.
                    If r2.Width > 5 Then
                        _g.DrawRectangle(p, r2)
                    End If

                    If m_blnShowValues Or m_blnHotSpots Then
                        ' For a bar below the baseline, r2.Top - y is its bottom edge and the
                        ' caption goes 10 pixels below it. For a bar above the baseline, the
                        ' caption goes 10 pixels above its top. Each caption also records the bar
                        ' rectangle and the anchor point on the bar's edge.
                        If y < 0 Then
                            m_vcc.AddCaption(New ValueCaption(CInt(r2.Left + (r2.Width / 2)),
                                 CInt(r2.Top - y + (10)), r2, CStr(e.Current), CInt(r2.Left + (r2.Width / 2)), CInt(r2.Top - y)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(CInt(r2.Left + (r2.Width / 2)),
                                 CInt(r2.Top - (10)), r2, CStr(e.Current), CInt(r2.Left + (r2.Width / 2)), CInt(r2.Top)))
                        End If
                    End If

                    x += sngColumnWidth
                Catch ex As Exception
                    x += sngColumnWidth
                End Try
            End While
        Next
    End Sub

End Class
