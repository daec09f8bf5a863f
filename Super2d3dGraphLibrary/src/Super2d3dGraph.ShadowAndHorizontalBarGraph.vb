Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ' SERIES
    ' /SERIES
    ' GRID
    ' /GRID
    ' VALUES
    ' /VALUES
    ' SHADOW
    ' WALLS BACKGROUND
    ' LABELs

    ' temporany global values

    ''' <summary>
    ''' draws shadows with colors c1 and c2, not using serie item autoColor functions
    ''' </summary>
    ''' <param name="r0"></param>
    ''' <param name="c1">color of one of the corners of the shadow (depending on bShadowSmooth shadow is drawn with colorblend or gradient)</param>
    ''' <param name="c2">color of one of the corners of the shadow (depending on bShadowSmooth shadow is drawn with colorblend or gradient)</param>
    ''' <remarks></remarks>
    Protected Sub m_DrawRectShadow(ByVal r0 As RectangleF, ByVal c1 As Color, ByVal c2 As Color)
        ' The shadow is moved right by the offset and up by 0.8 of it. An offset of 10 shifts it
        ' 10 px right and 8 px up.
        Dim r2 As New Rectangle(CInt(r0.Left + Me.m_intShadowOffset), CInt(r0.Top - Me.m_intShadowOffset * 0.8), _
            CInt(r0.Width), CInt(r0.Height))
        ' Plain shadows ignore the series colors and use one gray for both ends.
        If Not m_blnColoredShadows Then
            c1 = Color.DimGray
            c2 = c1
        End If
        ' Larger offsets give fainter shadows. An offset of 5 gives alpha 108, and 32 or more
        ' makes the shadow invisible.
        Dim alpha As Integer = Math.Max(128 - Me.m_intShadowOffset * 4, 0)
        c1 = Color.FromArgb(alpha, c1.R, c1.G, c1.B)
        c2 = Color.FromArgb(alpha, c2.R, c2.G, c2.B)
        If Me.m_blnShadowSmooth Then
            Dim cb As ColorBlend
            Dim gp As New GraphicsPath
            gp.AddRectangle(r2)
            Dim pbr As New PathGradientBrush(gp)
            cb = New ColorBlend(3)
            With cb
                .Colors = New Color() {Color.Transparent, c1, c2}
                ' For a path gradient, position 0 is the outline and 1 the centre. The shadow is
                ' transparent at its edge, c1 a fifth of the way in and c2 at the centre.
                .Positions = New Single() {0.0F, 0.2F, 1.0F}
            End With
            pbr.InterpolationColors = cb
            pbr.WrapMode = WrapMode.Clamp
            _g.FillBlurredPath(pbr, gp)
            pbr.Dispose()
            gp.Dispose()
        Else
            Using lgb As New LinearGradientBrush(r2, c1, c2, LinearGradientMode.Vertical)
                _g.FillRectangle(lgb, r2)
            End Using
        End If
    End Sub

    ''<remarks>works with arrays of arraylists whose items
    ''are of type Double </remarks>

    ''' <summary>
    ''' draws a bar graphs from left to right or vice versa
    ''' </summary>
    ''' <param name="r">rectangle that limits the archive where to draw it</param>
    ''' <remarks></remarks>
    Private Sub m_DrawHorizontalBarGraph(ByVal r As Rectangle)
        Dim y As Long
        Dim cTop, cBottom, cLeft, cRight As Color
        Dim cEight As Color
        Dim i As Long

        Dim v0, y0 As Double
        Dim vleft, vtop As Long

        Dim lngUBoundSeries As Long

        Dim rLine As RectangleF
        Dim rFill As Rectangle

        Dim legendFrm As New StringFormat

        ' hxsection divides by this count, so nothing is drawn without categories.
        If m_lngNumX = 0 Then Exit Sub
        ' ojo, este numX debe ser coherente (mayor o igual que numDividers, ya que es el número de divisiones
        ' que podemos ver en una misma vertical))
        lngUBoundSeries = UBound(m_arrSeries)
        Dim hxsection As Double = (r.Height) / (m_lngNumX)
        ' 75% of each section is shared by the series and the rest is left as gaps. With height
        ' 400, four categories and three series, a section is 100 px and each bar 25 px thick.
        Dim dxitem As Double = hxsection * (0.75 / (lngUBoundSeries + 1))
        ' view the tick lines of vertical axis !!!
        ' TO REMEMBER: 
        ' the vertical axis is the axis at the LEFT side of the graphic !!!
        ' (This applies to bar graphs or horizontal bar graphs, the opposite
        ' (for line graphs or vertical bar graphs))
        vleft = CLng(r.Left + Me.m_dblSeriesMiddleY / Me.m_dblSeriesRangeY * CDbl(r.Width))
        If Me.m_blnYAxisLabelsRotated Then
            legendFrm.Alignment = StringAlignment.Far
        Else
            legendFrm.Alignment = StringAlignment.Center
        End If
        Dim tickPen As New Pen(Me.m_YAxisColor)
        tickPen.DashStyle = DashStyle.Dot

        If m_lngNumDividersY > 0 Then
            ' The loop is inclusive, giving one line and label per divider plus the far edge. The
            ' fills skip the last pass because no band lies to its right.
            For i = 0 To Me.m_lngNumDividersY
                ' left position to draw the dividers in the horizontal axis !!!!
                vtop = CLng(r.Left + i * r.Width / CDbl(m_lngNumDividersY))
                If Not (Me.m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT) And i < m_lngNumDividersY Then
                    If i Mod 2 = 0 Then
                        cEight = Me.m_WallsBackColorPrincipal
                    Else
                        cEight = Me.m_WallsBackColorSecondary
                    End If
                    If Me.m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS Then
                        _g.FillRectangle(New SolidBrush(cEight), Rectangle.FromLTRB( _
                            vtop, _
                            r.Top, _
                            CInt(r.Left + (i + 1) * r.Width / CDbl(m_lngNumDividersY)), _
                            r.Bottom))
                    Else ' STYLEWALLBACKGROUND_COLUMNS
                        ' Each cell flips between the two colors along the column. Starting from
                        ' the parity of i makes neighbouring columns alternate, which forms a
                        ' checkerboard. Cells are raised one eighth of a section like the bars.
                        For y = 0 To m_lngNumX - 1
                            y0 = r.Top + y * hxsection - hxsection * 0.125
                            ' fill region entre dos divisiones consecutivas en el eje X
                            _g.FillRectangle(New SolidBrush(cEight), Rectangle.FromLTRB( _
                                CInt(vtop), _
                                CInt(y0), _
                                CInt(r.Left + (i + 1) * r.Width / CDbl(m_lngNumDividersY)), _
                                CInt(r.Top + (y + 1) * hxsection - hxsection * 0.125)))
                            If (y + i) Mod 2 = 0 Then
                                cEight = Me.m_WallsBackColorSecondary
                            Else
                                cEight = Me.m_WallsBackColorPrincipal
                            End If
                        Next ' y
                    End If
                End If
                _g.DrawLine(m_GridLineStyle, vtop, r.Top, vtop, r.Bottom)
                _g.DrawLine(tickPen, vtop, r.Bottom, vtop, r.Bottom + m_YAxisTickLength)
                ' draw also the legend for the dividers of the horizontal axis !!!
                v0 = i * Me.m_dblSeriesRangeY / CDbl(m_lngNumDividersY) + m_dblSeriesMinY
                If Me.m_blnYAxisLabelsRotated Then
                    Dim legend_size As SizeF = _g.MeasureString(v0.ToString(Me.m_YAxisNumericFormat), Me.m_YAxisValuesFont)
                    rLine = New RectangleF( _
                        CSng(vtop - legend_size.Width / 1.4142), _
                        CSng(r.Bottom + 10 + legend_size.Width / 1.4142), _
                        legend_size.Width, _
                        legend_size.Height)
                    _g.TranslateTransform(rLine.Left, rLine.Top)
                    _g.RotateTransform(-45)
                    ' Position now comes from the transform, so the box is drawn at the origin.
                    rLine = New RectangleF(0, 0, rLine.Width, rLine.Height)
                Else
                    rLine = New RectangleF( _
                        CSng(vtop - r.Width / CDbl(m_lngNumDividersY) / 2), _
                         CSng(r.Bottom + 10), _
                         CSng(r.Width / CDbl(m_lngNumDividersY)), _
                         CSng(20))
                End If
                _g.DrawString(v0.ToString(Me.m_YAxisNumericFormat), _
                     Me.m_YAxisValuesFont, New SolidBrush(Me.m_YAxisColor), rLine, legendFrm)
                ' Transforms would pile up across labels without this reset.
                _g.ResetTransform()
            Next i
        End If
        tickPen.Dispose()
        ' The Y-axis labels may have set Far alignment, so this returns to Center before the
        ' X-axis labels.
        legendFrm.Alignment = StringAlignment.Center
        ' draw the dividers along the vertical axis
        If m_blnShowDividersX Then
            ' Only inner boundaries get a line, since the plot edges are already bounded.
            For i = 1 To m_lngNumX - 1
                y0 = r.Top + i * hxsection
                _g.DrawLine(m_GridLineStyle, r.Left, CSng(y0), r.Right, CSng(y0))
            Next i
        End If
        ' draw the legend for the X axis values
        If Me.m_blnXAxis Then
            legendFrm.FormatFlags = StringFormatFlags.NoClip
            If Me.m_blnXAxisLabelsRotated90 Then
                legendFrm.Alignment = StringAlignment.Far
                ' Only as many labels are drawn as both the legend array and the categories allow.
                ' An empty legend array draws none.
                For i = 0 To Math.Min(UBound(Me.m_arrItemsLegend), m_lngNumX - 1)
                    Dim size As SizeF = _g.MeasureString(Me.m_arrItemsLegend(i), Me.m_XAxisValuesFont)
                    Dim xlabelsize As Integer = CInt(size.Width + 10)
                    size = _g.MeasureString(Me.m_arrItemsLegend(i), Me.m_XAxisValuesFont)
                    Dim ylabelsize As Integer = CInt(size.Height)
                    rLine = New RectangleF(r.Left - xlabelsize - 10, _
                        CSng(r.Top + i * hxsection + hxsection / 2 - ylabelsize / 2), _
                        xlabelsize, _
                        ylabelsize)
                    _g.DrawString(Me.m_arrItemsLegend(i), _
                         Me.m_XAxisValuesFont, New SolidBrush(Me.m_XAxisColor), rLine, legendFrm)
                Next i
            ElseIf Me.m_blnXAxisLabelsRotated Then
                legendFrm.Alignment = StringAlignment.Far
                For i = 0 To Math.Min(UBound(Me.m_arrItemsLegend), m_lngNumX - 1)
                    Dim size As SizeF = _g.MeasureString(Me.m_arrItemsLegend(i), Me.m_XAxisValuesFont)
                    Dim xlabelsize As Integer = CInt(size.Width + 10)
                    ' Rotated labels are cut to the axis height so long text does not run over the
                    ' chart.
                    xlabelsize = Math.Min(m_intXAxisHeight, xlabelsize)
                    size = _g.MeasureString(Me.m_arrItemsLegend(i), Me.m_XAxisValuesFont)
                    Dim ylabelsize As Integer = CInt(size.Height)

                    rLine = New RectangleF(CSng(r.Left - xlabelsize / 1.4142), _
                        CSng(r.Top + i * hxsection + hxsection / 2 - xlabelsize / 1.4142), _
                        xlabelsize, _
                        ylabelsize)
                    _g.RotateTransform(45)
                    ' Append applies the move after the rotation, so each label turns about its
                    ' own top-left corner. Prepending would rotate the offset too and throw the
                    ' label off its row.
                    _g.TranslateTransform(rLine.Left, rLine.Top, MatrixOrder.Append)
                    rLine = New RectangleF(0, 0, rLine.Width, rLine.Height)
                    _g.DrawString(Me.m_arrItemsLegend(i), _
                         Me.m_XAxisValuesFont, New SolidBrush(Me.m_XAxisColor), rLine, legendFrm)
                    _g.ResetTransform()
                Next i
            Else ' written vertically
                legendFrm.Alignment = StringAlignment.Center
                For i = 0 To Math.Min(UBound(Me.m_arrItemsLegend), m_lngNumX - 1)
                    rLine = New RectangleF(r.Left - 10, _
                        CSng(r.Top + i * hxsection - hxsection * 0.125), _
                        CSng(hxsection), _
                        250)
                    _g.RotateTransform(90)
                    _g.TranslateTransform(rLine.Left, rLine.Top, MatrixOrder.Append)
                    rLine = New RectangleF(0, 0, rLine.Width, rLine.Height)
                    _g.DrawString(Me.m_arrItemsLegend(i), _
                         Me.m_XAxisValuesFont, New SolidBrush(Me.m_XAxisColor), rLine, legendFrm)
                    _g.ResetTransform()
                Next i
            End If
        End If
        ' no wrap a las strings, for the A/f of the graph
        legendFrm.LineAlignment = StringAlignment.Center
        legendFrm.FormatFlags = StringFormatFlags.NoWrap
        ' shadows first, then the graphs
        Dim kdx As Long
        Dim xCounter As Integer
        Dim caption As ValueCaption
        ' Shadows are painted before any bar so the bars cover them.
        If m_blnShadow Then
            For kdx = 0 To lngUBoundSeries
                ' Bars start 12.5% into their section, so the 25% gap is split evenly above and
                ' below. Each series is stacked one bar thickness lower than the previous one.
                y0 = r.Top + hxsection * 0.125 + dxitem * kdx
                xCounter = 0
                For Each vgraph As Object In m_arrSeries(kdx)
                    Try
                        ' A Nothing item draws nothing, but its slot still advances, so later bars
                        ' keep their category rows.
                        If Not (vgraph Is Nothing) Then
                            Me.m_CalculateColorRampFromItem(kdx, xCounter, cRight, cLeft, cTop, cBottom, True, 0.2)
                            ' A value's bar ends at Left + (value - min) / range * width.
                            ' Subtracting the baseline offset makes v0 the signed length from
                            ' vleft, so bars grow either way from the baseline. A non-numeric item
                            ' throws and is swallowed by the Catch.
                            v0 = CDbl(((vgraph - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Width) - (Me.m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width))
                            If v0 < 0 Then
                                ' si es menor que cero, la serie empieza en la derecha y crece hacia la izquierda
                                rFill = New Rectangle(CInt(vleft + v0), CInt(y0), CInt(-v0), CInt(dxitem))
                                Me.m_DrawRectShadow(rFill, cRight, cLeft)
                            Else
                                ' Zero values get a 1 px bar so they stay visible and clickable.
                                If v0 = 0 Then v0 = 1.0#
                                ' así, las barras de 0 de alto no desaparecen !!
                                ' si es mayor que cero, la serie empieza en la izquierda y crece hacia la derecha
                                rFill = New Rectangle(CInt(vleft), CInt(y0), CInt(v0), CInt(dxitem))
                                Me.m_DrawRectShadow(rFill, cLeft, cRight)
                            End If

                        End If
                    Catch ex As Exception
                    End Try
                    xCounter += 1
                    y0 = y0 + hxsection
                Next
            Next
        End If ' Me.m_blnShadow
        For kdx = 0 To lngUBoundSeries
            ' para la primera iteración el Top2 es sólo el 0.1 de la altura de una unidad (máxima) del eje X, 
            y0 = r.Top + hxsection * 0.125 + dxitem * kdx
            xCounter = 0
            For Each vgraph As Object In m_arrSeries(kdx)
                Try
                    If Not (vgraph Is Nothing) Then
                        Me.m_CalculateColorRampFromItem(kdx, xCounter, cRight, cLeft, cTop, cBottom, True, 0.2)
                        v0 = CDbl(((vgraph - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Width) - (Me.m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width))
                        If v0 < 0 Then
                            ' si es menor que cero, la serie empieza en la derecha y crece hacia la izquierda
                            rFill = New Rectangle(CInt(vleft + v0), CInt(y0), CInt(-v0), CInt(dxitem))
                            ' The gradient colors are swapped against the positive case so the
                            ' ramp mirrors the direction of growth.
                            Using lgb As New LinearGradientBrush(rFill, cLeft, cRight, LinearGradientMode.Horizontal)
                                _g.FillRectangle(lgb, rFill)
                            End Using
                        Else
                            If v0 = 0 Then v0 = 1.0#
                            ' así, las barras de 0 de alto no desaparecen !!
                            ' si es mayor que cero, la serie empieza en la izquierda y crece hacia la derecha
                            rFill = New Rectangle(CInt(vleft), CInt(y0), CInt(v0), CInt(dxitem))
                            Using lgb As New LinearGradientBrush(rFill, cRight, cLeft, LinearGradientMode.Horizontal)
                                _g.FillRectangle(lgb, rFill)
                            End Using
                        End If
                        ' One border pen per series is required, indexed like m_arrSeries.
                        _g.DrawRectangle(Me.m_arrSeriesBorderStyle(kdx), rFill)
                        ' A caption is registered when either values or hot spots are on, with the
                        ' bar rectangle as its zone.
                        If Me.m_blnShowValues Or m_blnHotSpots Then
                            If v0 < 0 Then
                                ' The caption of a negative bar sits 10 px left of its left end. A
                                ' positive bar's caption sits 25 px right of its right end.
                                caption = New ValueCaption(kdx, xCounter, _
                                    rFill.Left - 10, _
                                    rFill.Top + rFill.Height / 2, _
                                    vgraph, _
                                    rFill.Left, rFill.Top + rFill.Height / 2)
                            Else
                                caption = New ValueCaption(kdx, xCounter, _
                                    rFill.Right + 25, _
                                    rFill.Top + rFill.Height / 2, _
                                    vgraph, _
                                    rFill.Right, rFill.Top + rFill.Height / 2)
                            End If
                            caption.AddZoneRectangle(rFill)
                            Me.m_vcc.AddCaption(caption)
                        End If

                    End If
                Catch ex As Exception
                End Try
                xCounter += 1
                y0 = y0 + hxsection
            Next
        Next
    End Sub

End Class
