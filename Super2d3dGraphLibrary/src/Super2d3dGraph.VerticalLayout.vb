' Lays out and paints a chart whose values run up the vertical axis, working inside the rectangle
' r passed in. The code first shrinks r step by step to make room for the Y-axis title, the value
' labels, the X-axis title and the X labels. It then paints the walls, grid lines, ticks and
' labels around the reduced r and stores it in m_rectChart. Next it sends r to one drawing routine
' chosen by m_lngStyle and SeriesDimensions. Last, it paints the Y-axis indicators, the zero-line
' surface, the calculation overlay and the value captions on that same r. In composite mode most
' of the layout is skipped and the m_rectChart kept from an earlier pass is reused, so the axes
' line up with the chart already drawn there.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports Microsoft.Win32


Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' r is ByVal, so reassigning it never changes the caller's rectangle. Each layout step
    ''' replaces r with a smaller Rectangle, and the final value is the plot area given to every
    ''' drawing routine and saved in m_rectChart.
    ''' </summary>
    Friend Sub m_RefreshGraphVertical(ByVal r As Rectangle)
        ' o records where the Y-axis title goes: the whole incoming rectangle for a left title, or
        ' a strip at the right edge for a right title. It stays an all-zero Rectangle when no
        ' title space is reserved, so o.Width then adds nothing at the right-axis step.
        Dim o As Rectangle
        ' Holds the widest measured value label plus padding during layout. It is reused later to
        ' hold the measured length of the Y-axis title when that title is drawn.
        Dim ValueAxisWidth As Integer = 0
        Dim YAxisTitleHeight As Integer = 0
        Dim xAcum As Double
        ' A new value-caption renderer is built on every refresh from the current show-values
        ' minimum and maximum. It is rendered only at the very end, once the plot rectangle is
        ' final.
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        'Calcula espacio para leyenda Valores
        If m_blnYAxis = True And m_YAxisTitle <> "" And m_blnIsPie() = False Then
            ' The title is drawn rotated 270 degrees, so its text height becomes the width of the
            ' vertical strip it needs. The Single result is rounded to Integer.
            YAxisTitleHeight = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont).Height
            ' For a left or both-sides title the strip comes off the left edge plus 10 px of gap.
            ' For example, r = (0,0,400,300) with a 16 px title becomes (26,0,374,300).
            If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_LEFT Or m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_BOTH Then
                'Calcular Recangulo para escritura de leyenda de valores
                o = New Rectangle(r.Left, r.Top, r.Width, r.Height)
                r = New Rectangle(r.Left + YAxisTitleHeight + 10, r.Top, r.Width - YAxisTitleHeight - 10, r.Height)
            End If
            ' This test reads r after the left step has run, so with BOTH the right strip is
            ' measured from the already narrowed rectangle. With BOTH, o is then overwritten by
            ' the right strip. Continuing the example, o = (384,0,16,300) and r = (26,0,348,300).
            If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_RIGHT Or m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_BOTH Then
                'Calcular Recangulo para escritura de leyenda de valores
                o = New Rectangle(r.Right - YAxisTitleHeight, r.Top, YAxisTitleHeight, r.Height)
                r = New Rectangle(r.Left, r.Top, r.Width - YAxisTitleHeight - 10, r.Height)
            End If
        End If


        ' Every layout and axis step below applies only to non-pie styles; pie styles go straight
        ' to the background and drawing stage with r unchanged.
        If m_blnIsPie() = False Then 'Para Todos los estilos menos PIE
            ' Stacked and accumulated styles label the axis with summed values, so the widest
            ' label is taken from the largest accumulated total m_dblSeriesMaxYAcum, padded by 5
            ' px.
            If m_lngStyle = STYLE2D3D.STYLE2D_ACUM Or m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED Or m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE3D_ACUM_BAR Then
                ValueAxisWidth = _g.MeasureString(m_dblSeriesMaxYAcum.ToString(m_YAxisNumericFormat), m_YAxisValuesFont).Width + 5
            Else
                Dim intValueAxisWidthBottom As Integer
                ' For the other styles both extremes are measured, because a negative minimum with
                ' its minus sign can be wider than the maximum. For example, "100" at 24 px gives
                ' 34, "-250" at 30 px gives 40, and 40 is kept.
                ValueAxisWidth = _g.MeasureString(m_dblSeriesMaxY.ToString(m_YAxisNumericFormat), m_YAxisValuesFont).Width + 10
                intValueAxisWidthBottom = _g.MeasureString(m_dblSeriesMinY.ToString(m_YAxisNumericFormat), m_YAxisValuesFont).Width + 10
                If intValueAxisWidthBottom > ValueAxisWidth Then
                    ValueAxisWidth = intValueAxisWidthBottom
                End If
            End If

            ' Composite mode swaps in the stored chart rectangle, dropping every reservation made
            ' above. The value-axis, X-title and X-label space is then not recalculated, so these
            ' axes align exactly with the plot area of the earlier pass.
            If m_blnCompositeMode = True Then '2d3d Estaticos
                r = m_rectChart
            Else

                'Calcula espacio para Valores
                If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_LEFT Or m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_BOTH Then
                    ' The left label column is 0 when the Y axis is hidden or has no dividers. It
                    ' takes the measured ValueAxisWidth when m_YAxisLeftWidth is 0, and otherwise
                    ' the fixed configured width.
                    If m_blnYAxis = True And m_lngNumDividersY > 0 Then
                        If m_YAxisLeftWidth = 0 Then
                            m_YAxisCurrentWidth = ValueAxisWidth
                        Else
                            m_YAxisCurrentWidth = m_YAxisLeftWidth
                        End If
                    Else
                        ' The rectangle then loses that column on the left and the configured
                        ' m_YAxisRightWidth on the right, so a fixed right width is kept free even
                        ' when only the left axis shows.
                        m_YAxisCurrentWidth = 0
                    End If
                    'Calcular Recangulo para escritura de Valores
                    r = New Rectangle(r.Left + m_YAxisCurrentWidth, r.Top, r.Width - m_YAxisCurrentWidth - m_YAxisRightWidth, r.Height)
                End If

                If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_RIGHT Or m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_BOTH Then
                    If m_blnYAxis = True Then
                        ' On the right side the label column also absorbs o.Width, the right-hand
                        ' title strip. When the axis is hidden, m_YAxisCurrentWidth is not
                        ' reassigned here and keeps whatever value it already held.
                        ValueAxisWidth += o.Width
                        If m_YAxisRightWidth = 0 Then
                            m_YAxisCurrentWidth = ValueAxisWidth
                        Else
                            m_YAxisCurrentWidth = m_YAxisRightWidth
                        End If
                    End If
                    'Calcular Recangulo para escritura de Valores
                    r = New Rectangle(r.Left + m_YAxisLeftWidth, r.Top, r.Width - m_YAxisLeftWidth - m_YAxisCurrentWidth, r.Height)
                End If

                'Deja espacio para escritura de titulo del grafico (Xaxistitle)
                If m_XAxisTitle <> "" And m_blnIsPie() = False Then
                    Dim f As StringFormat
                    Dim rCaption As RectangleF
                    Dim captionSize As Integer
                    f = New StringFormat
                    f.Alignment = StringAlignment.Center
                    f.LineAlignment = StringAlignment.Near
                    ' The X-axis title is painted centred along the bottom of the current r,
                    ' starting captionSize + 10 above its bottom edge. The rectangle then shrinks
                    ' by captionSize + 20, so the title sits inside the strip that was removed.
                    ' For example, a 15 px title takes a 35 px strip.
                    captionSize = _g.MeasureString(m_XAxisTitle, m_XAxisTitleFont).Height
                    If m_blnCompositeMode = False Then
                        rCaption = New RectangleF(r.Left, r.Bottom - captionSize - 10, r.Width, captionSize)
                        _g.DrawString(m_XAxisTitle, m_XAxisTitleFont, New SolidBrush(m_XAxisColor), rCaption, f)
                    End If
                    r = New Rectangle(r.Left, r.Top, r.Width, r.Height - captionSize - 20)
                End If
                'Calcula si OK para eje X bidimensionales
                Dim XAxisHeight As Integer = 0
                ' Space for the X labels is reserved only when the X axis is shown and legend
                ' items exist. It starts at the one-line height of the first legend item and may
                ' grow for rotated labels.
                If m_blnXAxis = True And m_arrItemsLegend.Length > 0 Then
                    XAxisHeight = _g.MeasureString(m_arrItemsLegend(0), m_XAxisValuesFont).Height
                    ' Text rotated 90 degrees stands as tall as it is wide, so the tallest label
                    ' equals the widest measured text. Which text is measured depends on how the
                    ' labels will later be produced.
                    If m_blnXAxisLabelsRotated90 = True Then
                        ' Date/time XY styles label with dates up to m_XAxisMaxDateTime, so that
                        ' formatted value stands in for the widest label.
                        If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
                            Dim intVal As Long
                            intVal = _g.MeasureString(m_XAxisMaxDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width
                            If intVal > XAxisHeight Then
                                XAxisHeight = intVal
                            End If
                        ElseIf m_XAxisScaleMode = ScaleMode.SCALEMODE_FIXED_DATETIME Then
                            Dim intVal As Long
                            intVal = _g.MeasureString(m_XAxisScaleMaximumDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width
                            If intVal > XAxisHeight Then
                                XAxisHeight = intVal
                            End If
                        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
                            Dim intVal As Long
                            intVal = _g.MeasureString(m_dblSeriesMaxX.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width
                            If intVal > XAxisHeight Then
                                XAxisHeight = intVal
                            End If
                        Else
                            Dim i As Integer
                            Dim intVal As Long
                            ' Category styles print the legend items themselves, so every item is
                            ' measured and the widest one wins.
                            For i = 0 To UBound(m_arrItemsLegend)
                                intVal = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width
                                If intVal > XAxisHeight Then
                                    XAxisHeight = intVal
                                End If
                            Next i
                        End If
                    ElseIf m_blnXAxisLabelsRotated = True Then
                        ' A label rotated 45 degrees rises by its length divided by √2. For
                        ' example, a 140 px label needs about 99 px of height.
                        If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
                            Dim intVal As Long
                            intVal = _g.MeasureString(m_XAxisMaxDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width / 1.4142135623731
                            If intVal > XAxisHeight Then
                                XAxisHeight = intVal
                            End If
                        ElseIf m_XAxisScaleMode = ScaleMode.SCALEMODE_FIXED_DATETIME Then
                            Dim intVal As Long
                            intVal = _g.MeasureString(m_XAxisScaleMaximumDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width / 1.4142135623731
                            If intVal > XAxisHeight Then
                                XAxisHeight = intVal
                            End If
                        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
                            Dim intVal As Long
                            intVal = _g.MeasureString(m_dblSeriesMaxX.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width / 1.4142135623731
                            If intVal > XAxisHeight Then
                                XAxisHeight = intVal
                            End If
                        Else
                            Dim i As Integer
                            Dim intVal As Long
                            For i = 0 To UBound(m_arrItemsLegend)
                                intVal = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width / 1.4142135623731
                                If intVal > XAxisHeight Then
                                    XAxisHeight = intVal
                                End If
                            Next i
                        End If
                    End If
                    ' The reserved height is capped by m_intXAxisHeight. The rectangle then loses
                    ' that height plus 20 px, and the labels are later drawn from r.Bottom + 10
                    ' into that strip.
                    XAxisHeight = Math.Min(m_intXAxisHeight, XAxisHeight)
                    r = New Rectangle(r.Left, r.Top, r.Width, r.Height - XAxisHeight - 20)
                End If

            End If

            ' The Y-axis title is drawn even in composite mode, using the o strip saved during the
            ' first layout step.
            If m_blnYAxis = True And m_YAxisTitle <> "" Then
                'Graba leyenda de Valores
                Dim f As New StringFormat
                f.FormatFlags = 0
                ' ValueAxisWidth now holds the title's text length plus 10, which becomes the box
                ' width along the rotated text direction.
                ValueAxisWidth = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont).Width + 10
                Dim rCaption As New RectangleF
                ' After a 270-degree turn the text runs upward from its origin. Placing the origin
                ' half the title length below the vertical centre of r therefore centres the
                ' title. For example, Top 0, Height 200 and length 80 give an origin at y 140, so
                ' the text spans 140 to 60 around 100.
                rCaption = New RectangleF(o.Left, r.Top + (r.Height / 2) + (ValueAxisWidth / 2), ValueAxisWidth, YAxisTitleHeight)
                ' The rotation is set first and the translation is appended, so the text turns
                ' about (0,0) before being moved to the anchor. The box is then rebuilt at the
                ' origin for drawing in the rotated space.
                _g.RotateTransform(270)
                _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                _g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), rCaption, f)
                ' The transform is cleared at once so that no later drawing inherits the rotation.
                _g.ResetTransform()
            End If

            Dim p As Double
            'Ticks y líneas horizontales para Valores
            If m_blnYAxis = True And m_lngNumDividersY > 0 And Me.m_lngStyle < 100 Then
                Dim fStrF As StringFormat
                Dim i As Integer
                Dim iY, iX As Double
                Dim yAcum As Double
                Dim cT As Color
                Dim pHoriz As Pen
                Dim rBackgound As Rectangle
                fStrF = New StringFormat
                pHoriz = New Pen(m_YAxisColor)
                pHoriz.DashStyle = DashStyle.Dot
                ' p is the width of one category column, used only by the checked wall pattern
                ' below.
                p = r.Width / m_lngNumX
                If m_blnCompositeMode = False Then  '2d3d Estaticos
                    ' Walls are painted only outside composite mode and when not transparent.
                    ' Solid and gradient walls fill the whole plot rectangle, and gradients run
                    ' vertically between the principal and secondary colours.
                    If m_WallsBackStyle <> StyleWallBackground.STYLEWALLBACKGROUND_TRANSPARENT Then
                        If m_WallsBackStyle = StyleWallBackground.STYLEWALLBACKGROUND_SOLID Then
                            'Interior opaco
                            Using wallBrush As New SolidBrush(m_WallsBackColorPrincipal)
                                _g.FillRectangle(wallBrush, r)
                            End Using
                        ElseIf m_WallsBackStyle = StyleWallBackground.STYLEWALLBACKGROUND_GRADIENT Then
                            'Degradado
                            Using wallBrush As New LinearGradientBrush(r, m_WallsBackColorPrincipal, m_WallsBackColorSecondary, LinearGradientMode.Vertical)
                                _g.FillRectangle(wallBrush, r)
                            End Using
                        ElseIf m_WallsBackStyle = StyleWallBackground.STYLEWALLBACKGROUND_GRADIENT_INVERTED Then
                            'Degradado invertido
                            Using wallBrush As New LinearGradientBrush(r, m_WallsBackColorSecondary, m_WallsBackColorPrincipal, LinearGradientMode.Vertical)
                                _g.FillRectangle(wallBrush, r)
                            End Using
                        Else
                            ' Band and check walls step through the divider rows from the bottom.
                            ' Row i spans from r.Bottom - (i+1)·h/N up to iY = r.Bottom - i·h/N.
                            ' The extra pass at i = N only repeats the top line and is skipped by
                            ' the i < N test. For example, N 4, height 200 and bottom 250 make row
                            ' 0 run from 200 to 250.
                            For i = 0 To CInt(m_lngNumDividersY)
                                iY = r.Bottom - (i * r.Height / m_lngNumDividersY)
                                If i < m_lngNumDividersY Then
                                    ' Even rows start with the principal colour and odd rows with
                                    ' the secondary colour, so stacked bands alternate.
                                    If i Mod 2 = 0 Then
                                        cT = m_WallsBackColorPrincipal
                                    Else
                                        cT = m_WallsBackColorSecondary
                                    End If
                                    If m_WallsBackStyle = StyleWallBackground.STYLEWALLBACKGROUND_BANDS Then
                                        'Bandas
                                        rBackgound = Rectangle.FromLTRB(r.Left, r.Bottom - ((i + 1) * r.Height / m_lngNumDividersY), r.Right, iY)
                                        Using cellBrush As New SolidBrush(cT)
                                            _g.FillRectangle(cellBrush, rBackgound)
                                        End Using
                                    Else
                                        'Cheques
                                        For j As Integer = 0 To m_lngNumX - 1
                                            iX = r.Left + (j * p)
                                            rBackgound = Rectangle.FromLTRB(iX, r.Bottom - ((i + 1) * r.Height / m_lngNumDividersY), r.Left + (j + 1) * p, iY)
                                            Using cellBrush As New SolidBrush(cT)
                                                _g.FillRectangle(cellBrush, rBackgound)
                                            End Using
                                            If (j + i) Mod 2 = 0 Then
                                                cT = m_WallsBackColorSecondary
                                            Else
                                                cT = m_WallsBackColorPrincipal
                                            End If
                                        Next j
                                    End If
                                End If
                            Next
                        End If
                    End If

                End If
                ' Left labels are right-aligned and not wrapped, so numbers end flush against the
                ' tick marks.
                If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_LEFT Or m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_BOTH Then
                    fStrF.Alignment = StringAlignment.Far
                    fStrF.FormatFlags = StringFormatFlags.NoWrap
                    For i = 0 To CInt(m_lngNumDividersY)
                        iY = r.Bottom - ((i * r.Height) / m_lngNumDividersY)
                        ' The tick and the dotted-style grid line are drawn at every divider only
                        ' when m_blnShowDividersY is set. The bottom (i = 0) and top (i = N) lines
                        ' are always drawn, while the label is written at every divider.
                        If m_blnShowDividersY = True Or i = 0 Or i = m_lngNumDividersY Then
                            _g.DrawLine(pHoriz, r.Left - m_YAxisTickLength, iY, r.Left, iY)
                            _g.DrawLine(m_GridLineStyle, r.Left + 1, iY, r.Right - 1, iY)
                        End If
                        ' Each label box is 20 px tall and centred on its line. Its right edge
                        ' sits at the start of the tick, and its width is m_YAxisCurrentWidth.
                        Dim rCaption As New RectangleF(r.Left - m_YAxisCurrentWidth - m_YAxisTickLength, CSng(iY - 10), m_YAxisCurrentWidth, 20)
                        ' The label value is interpolated linearly from the bottom: min +
                        ' i·range/N, using the accumulated range for accumulated styles. For
                        ' example, min 0, range 100 and N 4 give 0, 25, 50, 75 and 100 from bottom
                        ' to top.
                        If Me.m_lngStyle = STYLE2D3D.STYLE2D_ACUM Or Me.m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED Then
                            yAcum = ((i * m_dblSeriesRangeYAcum / CDbl(m_lngNumDividersY))) + m_dblSeriesMinYAcum
                        Else
                            yAcum = ((i * m_dblSeriesRangeY / CDbl(m_lngNumDividersY))) + m_dblSeriesMinY
                        End If
                        ' For rotated labels the origin moves to the box corner, 35 px lower, and
                        ' the -45-degree rotation is prepended so it acts in the label's local
                        ' space. The box is then rebuilt at (0,0).
                        If Me.m_blnYAxisLabelsRotated = True Then
                            _g.TranslateTransform(rCaption.Left, rCaption.Top + (35))
                            _g.RotateTransform(-45)
                            rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                        End If

                        _g.DrawString(yAcum.ToString(m_YAxisNumericFormat), m_YAxisValuesFont, New SolidBrush(m_YAxisColor), rCaption, fStrF)
                        ' The transform is reset after every label, rotated or not, so each label
                        ' starts from an identity transform.
                        _g.ResetTransform()
                    Next i
                End If

                'Now Right........................................
                If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_RIGHT Or m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_BOTH Then
                    ' Right labels are left-aligned and begin 5 px to the right of r, while ticks
                    ' extend outward from the right edge.
                    fStrF.Alignment = StringAlignment.Near
                    fStrF.FormatFlags = StringFormatFlags.NoWrap
                    For i = 0 To CInt(m_lngNumDividersY)
                        iY = r.Bottom - ((i * r.Height) / m_lngNumDividersY)
                        If m_blnShowDividersY = True Or i = 0 Or i = m_lngNumDividersY Then
                            ' In composite mode only the tick is drawn, so the grid lines already
                            ' painted by the earlier pass are not doubled.
                            If m_blnCompositeMode = True Then
                                _g.DrawLine(pHoriz, r.Right, iY, r.Right + m_YAxisTickLength, iY)
                            Else
                                _g.DrawLine(pHoriz, r.Right, iY, r.Right + m_YAxisTickLength, iY)
                                _g.DrawLine(m_GridLineStyle, r.Left + 1, iY, r.Right - 1, iY)
                            End If
                        End If
                        Dim rCaption As New RectangleF(r.Right + 5, CSng(iY - 10), m_YAxisCurrentWidth, 20)
                        ' The values repeat the left-side interpolation exactly, so both scales
                        ' agree when the axis is on both sides.
                        If Me.m_lngStyle = STYLE2D3D.STYLE2D_ACUM Or Me.m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED Then
                            yAcum = ((i * m_dblSeriesRangeYAcum / CDbl(m_lngNumDividersY))) + m_dblSeriesMinYAcum
                        Else
                            yAcum = ((i * m_dblSeriesRangeY / CDbl(m_lngNumDividersY))) + m_dblSeriesMinY
                        End If
                        If Me.m_blnYAxisLabelsRotated = True Then
                            _g.TranslateTransform(rCaption.Left, rCaption.Top + (35))
                            _g.RotateTransform(-45)
                            rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                        End If
                        _g.DrawString(yAcum.ToString(m_YAxisNumericFormat), m_YAxisValuesFont, New SolidBrush(m_YAxisColor), rCaption, fStrF)
                        _g.ResetTransform()
                    Next i
                End If
            End If

            Dim pVert As Pen
            Dim xTick As Double
            ' Outside composite mode, 2D styles get their X ticks, vertical grid and labels here;
            ' 3D styles are handled in the Else branch further down.
            If m_lngStyle < 100 And m_blnCompositeMode = False Then '2d3d Estaticos
                Dim iNumDividersX, k As Integer
                Dim iAcumDivX As Double
                pVert = New Pen(m_XAxisColor)
                If m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Or m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Or m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
                    'Calculates dividersX and Labels values from Minimum values
                    If m_lngNumDividersX <> 0 Then
                        iAcumDivX = m_lngNumX / m_lngNumDividersX
                        iNumDividersX = m_lngNumDividersX
                    Else
                        iNumDividersX = m_lngNumX - 1 'Veces que hay que poner step
                        If iNumDividersX < 1 Then
                            iNumDividersX = 1
                        End If
                        iAcumDivX = 1
                    End If
                    ' Minor 4 px ticks are drawn at the inner divisions only, 1 to N-1. For
                    ' example, width 400 with 4 divisions puts them at 100, 200 and 300 px from
                    ' the left.
                    p = r.Width / iNumDividersX
                    For k = 1 To iNumDividersX - 1
                        'Muestra  as rayas y puntos del eje x
                        xTick = r.Left + (k * p)
                        _g.DrawLine(pVert, xTick, r.Bottom, xTick, r.Bottom + 4)
                    Next k
                Else
                    ' For category styles with a divider count, xAcum is 0 so labels sit on the
                    ' divider lines. Legend items are sampled every (numX-1)/N items, and a step
                    ' of 0 becomes 1. For example, 10 items and 3 dividers step by 3.
                    If m_lngNumDividersX <> 0 Then
                        p = r.Width / m_lngNumDividersX
                        xAcum = 0
                        iAcumDivX = (m_lngNumX - 1) / m_lngNumDividersX
                        If iAcumDivX = 0 Then
                            iAcumDivX = 1
                        End If
                        iNumDividersX = m_lngNumDividersX
                    Else
                        ' Without a divider count every category gets a column of width/numX.
                        ' xAcum equals that width, so labels shift half a column to the column
                        ' centre. In the XY branch xAcum keeps its initial 0.
                        xAcum = r.Width / m_lngNumX
                        p = r.Width / m_lngNumX
                        iAcumDivX = 1
                        iNumDividersX = m_lngNumX - 1
                    End If
                    If iNumDividersX < 1 Then
                        iNumDividersX = 1
                    End If
                End If
                'New code to show m_blnShowDividersX on Horizontal Scale Style
                If m_blnShowDividersX = True Then
                    For k = 1 To iNumDividersX
                        'Show XAxis Lines
                        xTick = r.Left + (k * p)
                        _g.DrawLine(m_GridLineStyle, xTick, r.Top + 1, xTick, r.Bottom - 1)
                    Next k
                End If
                'End Show m_blnShowDividersX=true
                If m_XAxisTickLength > 0 Then
                    ' The configured X ticks start 1 px below the plot and are drawn at the same N
                    ' positions as the grid.
                    For k = 1 To iNumDividersX
                        xTick = r.Left + (k * p)
                        _g.DrawLine(pVert, xTick, r.Bottom + 1, xTick, r.Bottom + m_XAxisTickLength)
                    Next k
                End If

                'Labels Eje X
                Dim fStrF As StringFormat
                fStrF = New StringFormat
                ' Labels are not clipped to their layout box, so long text still shows past narrow
                ' boxes. The default far alignment is replaced by centre alignment for horizontal
                ' labels.
                fStrF.FormatFlags = StringFormatFlags.NoClip
                fStrF.Alignment = StringAlignment.Far
                If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
                    Dim dtmMaxX As DateTime
                    Dim lngMinX, lngRangeX As Long

                    ' Date labels are spaced evenly in ticks between the minimum and maximum
                    ' dates. For example, a one-day range with 4 divisions labels every 6 hours.
                    lngMinX = m_XAxisMinDateTime.Ticks
                    lngRangeX = m_XAxisMaxDateTime.Ticks - lngMinX
                    If m_blnXAxis = True Then
                        Dim i As Integer = 0
                        If m_blnXAxisLabelsRotated90 = True Then
                            For i = 0 To iNumDividersX
                                dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                Dim tx As String
                                tx = (dtmMaxX).ToString(m_XAxisNumericFormat)
                                Dim xSizeF As SizeF
                                Dim XAxisHeight As Integer
                                Dim XAxisMargin As Integer
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                ' The box along the text direction is the label width plus 10,
                                ' capped by m_intXAxisHeight, which is also the cap used when the
                                ' space was reserved.
                                XAxisMargin = xSizeF.Width + 10
                                XAxisHeight = xSizeF.Height
                                XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                Dim rCaption As RectangleF
                                ' The box anchor is the divider position, shifted right by half a
                                ' column when labels are centred on columns (xAcum > 0), and 10 px
                                ' below the plot.
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2), r.Bottom + 10, XAxisMargin, XAxisHeight)

                                ' After the 270-degree turn the text runs upward. The origin is
                                ' placed XAxisMargin below the anchor and half a text height to
                                ' the left. Far alignment then ends each label next to the axis
                                ' and centres it on the tick.
                                _g.RotateTransform(270)
                                _g.TranslateTransform(rCaption.Left - (XAxisHeight / 2), rCaption.Top + XAxisMargin, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()

                            Next
                        ElseIf m_blnXAxisLabelsRotated = True Then
                            For i = 0 To iNumDividersX
                                dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                Dim tx As String
                                tx = (dtmMaxX).ToString(m_XAxisNumericFormat)
                                Dim xSizeF As SizeF
                                Dim XAxisHeight, XAxisMargin As Integer
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                XAxisMargin = xSizeF.Width + 10
                                ' For 45-degree labels the box is made 100 px taller than one line
                                ' of text.
                                XAxisHeight = xSizeF.Height + 100

                                Dim rCaption As RectangleF
                                ' Moving the anchor left and down by margin/1.4142, the horizontal
                                ' and vertical reach of a 45-degree run of that length, brings the
                                ' far end of the rotated text back near the tick, since far
                                ' alignment places the text there.
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - XAxisMargin / 1.4142, r.Bottom + 10 + (XAxisMargin / 1.4142), XAxisMargin, XAxisHeight)
                                _g.RotateTransform(-45)
                                _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()
                            Next
                        Else
                            ' Unrotated date labels are centred on their position. Their box is at
                            ' least the column width and widens to the full text width, and the
                            ' 250 px height leaves room for wrapped lines.
                            fStrF.Alignment = StringAlignment.Center
                            i = 0
                            For i = 0 To iNumDividersX
                                dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                Dim tx As String
                                tx = (dtmMaxX).ToString(m_XAxisNumericFormat)
                                Dim xSizeF, xSizeFAcum As Double
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont).Width
                                xSizeFAcum = Math.Max(xAcum, xSizeF)
                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - xSizeFAcum / 2, r.Bottom + 10, xSizeFAcum, 250)

                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                            Next
                        End If
                    End If
                ElseIf Me.XAxisScaleMode = ScaleMode.SCALEMODE_FIXED_DATETIME Then
                    Dim dtmMaxX As DateTime
                    Dim lngMinX, lngRangeX As Long

                    ' This block repeats the date labelling above, but with the fixed scale bounds
                    ' m_XAxisScaleMinimumDateTime and m_XAxisScaleMaximumDateTime in place of the
                    ' data's date range.
                    lngMinX = m_XAxisScaleMinimumDateTime.Ticks
                    lngRangeX = m_XAxisScaleMaximumDateTime.Ticks - lngMinX
                    If m_blnXAxis = True Then
                        Dim i As Integer = 0
                        If m_blnXAxisLabelsRotated90 = True Then
                            For i = 0 To iNumDividersX
                                dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                Dim tx As String
                                tx = (dtmMaxX).ToString(m_XAxisNumericFormat)
                                Dim xSizeF As SizeF
                                Dim XAxisHeight As Integer
                                Dim XAxisMargin As Integer
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                XAxisMargin = xSizeF.Width + 10
                                XAxisHeight = xSizeF.Height
                                XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2), r.Bottom + 10, XAxisMargin, XAxisHeight)

                                _g.RotateTransform(270)
                                _g.TranslateTransform(rCaption.Left - (XAxisHeight / 2), rCaption.Top + XAxisMargin, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()

                            Next
                        ElseIf m_blnXAxisLabelsRotated = True Then
                            For i = 0 To iNumDividersX
                                dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                Dim tx As String
                                tx = (dtmMaxX).ToString(m_XAxisNumericFormat)
                                Dim xSizeF As SizeF
                                Dim XAxisHeight, XAxisMargin As Integer
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                XAxisMargin = xSizeF.Width + 10
                                XAxisHeight = xSizeF.Height + 100

                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - XAxisMargin / 1.4142, r.Bottom + 10 + (XAxisMargin / 1.4142), XAxisMargin, XAxisHeight)
                                _g.RotateTransform(-45)
                                _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()
                            Next
                        Else
                            fStrF.Alignment = StringAlignment.Center
                            i = 0
                            For i = 0 To iNumDividersX
                                dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                Dim tx As String
                                tx = (dtmMaxX).ToString(m_XAxisNumericFormat)
                                Dim xSizeF, xSizeFAcum As Double
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont).Width
                                xSizeFAcum = Math.Max(xAcum, xSizeF)
                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - xSizeFAcum / 2, r.Bottom + 10, xSizeFAcum, 250)

                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                            Next
                        End If
                    End If
                ElseIf m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Or m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
                    If m_blnXAxis = True Then
                        Dim i As Integer
                        If m_blnXAxisLabelsRotated90 = True Then
                            For i = 0 To iNumDividersX
                                Dim tx As String
                                ' Numeric XY labels interpolate from m_dblSeriesMinX across
                                ' m_dblSeriesRangeX. For example, min 0, range 50 and 5 divisions
                                ' give 0, 10, 20, 30, 40 and 50.
                                tx = (m_dblSeriesMinX + (i * m_dblSeriesRangeX / iNumDividersX)).ToString(m_XAxisNumericFormat)
                                Dim xSizeF As SizeF
                                Dim XAxisHeight, XAxisMargin As Integer
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                XAxisMargin = xSizeF.Width + 10
                                XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                XAxisHeight = xSizeF.Height
                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2), r.Bottom + 10, XAxisMargin, XAxisHeight)

                                _g.RotateTransform(270)
                                _g.TranslateTransform(rCaption.Left - (XAxisHeight / 2), rCaption.Top + XAxisMargin, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()

                            Next
                        ElseIf m_blnXAxisLabelsRotated = True Then
                            For i = 0 To iNumDividersX
                                Dim tx As String
                                tx = (m_dblSeriesMinX + (i * m_dblSeriesRangeX / iNumDividersX)).ToString(m_XAxisNumericFormat)
                                Dim xSizeF As SizeF
                                Dim XAxisHeight, XAxisMargin As Integer
                                xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                XAxisMargin = xSizeF.Width + 10
                                XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                XAxisHeight = xSizeF.Height + 100
                                Dim rCaption As RectangleF
                                ' This rotated placement omits the xAcum/2 shift, which is 0 in
                                ' this XY branch anyway.
                                rCaption = New RectangleF(r.Left + (i * p) - (XAxisMargin / 1.4142), r.Bottom + 10 + (XAxisMargin / 1.4142), XAxisMargin, XAxisHeight)
                                _g.RotateTransform(-45)
                                _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()
                            Next
                        Else
                            fStrF.Alignment = StringAlignment.Center
                            For i = 0 To iNumDividersX
                                Dim tx As String
                                tx = (m_dblSeriesMinX + (i * m_dblSeriesRangeX / iNumDividersX)).ToString(m_XAxisNumericFormat)
                                Dim rCaption As RectangleF
                                ' Each unrotated numeric label gets a box one division wide,
                                ' centred on its divider line.
                                rCaption = New RectangleF(r.Left - (p / 2) + (i * p), r.Bottom + 10, p, 250)

                                _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                            Next
                        End If
                    End If
                    ' When m_caption exists and legend items were set, its Caption is rebuilt from
                    ' the legend item at m_caption.itemIndex, then ": ", then m_caption's
                    ' default-indexed result for m_HotSpotNumericFormat. The legend array must
                    ' reach that index.
                    If Me.m_caption IsNot Nothing And m_blnItemsLegendSet = True Then
                        Me.m_caption.Caption = m_arrItemsLegend(m_caption.itemIndex) & ": " & m_caption(Me.m_HotSpotNumericFormat)
                    End If

                Else
                    ' i is Double so that it can step by a fractional iAcumDivX. Indexing the
                    ' legend rounds it to Integer: a step of 2.5 visits items 0, 2, 5 and 8. d
                    ' counts the labels drawn and gives each one its divider slot.
                    Dim i As Double
                    If m_blnXAxis = True Then
                        Dim d As Integer = 0
                        If m_blnXAxisLabelsRotated90 = True Then
                            For i = 0 To m_lngNumX - 1 Step iAcumDivX
                                Dim XAxisHeight, XAxisMargin As Integer
                                XAxisMargin = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width + 10
                                XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                XAxisHeight = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Height
                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (d * p) + (xAcum / 2), r.Bottom + 10, XAxisMargin, XAxisHeight)

                                _g.RotateTransform(270)
                                _g.TranslateTransform(rCaption.Left - (XAxisHeight / 2), rCaption.Top + XAxisMargin, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()
                                d += 1
                            Next
                        ElseIf m_blnXAxisLabelsRotated = True Then
                            For i = 0 To m_lngNumX - 1 Step iAcumDivX
                                Dim XAxisHeight, XAxisMargin As Integer
                                XAxisMargin = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width + 10
                                XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                XAxisHeight = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Height + 100
                                Dim rCaption As RectangleF
                                rCaption = New RectangleF(r.Left + (d * p) + (xAcum / 2) - XAxisMargin / 1.4142,
                                            r.Bottom + 10 + (XAxisMargin / 1.4142), XAxisMargin, XAxisHeight)
                                _g.RotateTransform(-45)
                                _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                                rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                _g.ResetTransform()
                                d += 1
                            Next
                        Else
                            fStrF.Alignment = StringAlignment.Center
                            Dim aa As Double
                            For i = 0 To iNumDividersX
                                ' Unrotated category labels instead loop over divider slots and
                                ' pick item Int(i·iAcumDivX), which truncates. Slots past the end
                                ' of the legend array are skipped.
                                If m_arrItemsLegend.Length > Int(i * iAcumDivX) Then
                                    aa = _g.MeasureString(m_arrItemsLegend(Int(i * iAcumDivX)), m_XAxisValuesFont).Width
                                    ' Each label box is the text width capped at xAcum, centred on
                                    ' the column centre.
                                    If aa > xAcum Then
                                        aa = xAcum
                                    End If
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - aa / 2, r.Bottom + 10, aa, 250)

                                    _g.DrawString(m_arrItemsLegend(Int(i * iAcumDivX)), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                End If
                            Next
                        End If
                    End If
                    ' This branch rebuilds the caption only when the X scale mode is
                    ' SCALEMODE_FIXED.
                    If Me.m_caption IsNot Nothing And m_blnItemsLegendSet = True And Me.m_XAxisScaleMode = ScaleMode.SCALEMODE_FIXED Then
                        Me.m_caption.Caption = m_arrItemsLegend(m_caption.itemIndex) & ": " & m_caption(Me.m_HotSpotNumericFormat)
                    End If

                End If
            Else
                'Eje X 3D
                If m_lngStyle >= 100 And m_blnCompositeMode = False Then
                    Dim iNumDividersX As Integer
                    Dim iAcumDivX As Double
                    If m_lngNumDividersX <> 0 Then
                        ' With a divider count, N-1 gaps span the reduced width, so the first and
                        ' last labels fall at both ends. For example, width 500, slant 50 and 4
                        ' dividers give p 150. Without one, each of numX columns gets
                        ' (500-50)/numX, and labels are centred by xAcum.
                        p = ((r.Width - m_sngSlantX) / (m_lngNumDividersX - 1))
                        iAcumDivX = m_lngNumX / m_lngNumDividersX
                        iNumDividersX = m_lngNumDividersX - 1
                        xAcum = 0
                    Else
                        xAcum = (r.Width - m_sngSlantX) / m_lngNumX
                        p = (r.Width - m_sngSlantX) / m_lngNumX
                        iAcumDivX = 1
                        iNumDividersX = m_lngNumX - 1
                    End If
                    ' At least one division is kept, so the interpolation loops always run from 0
                    ' to at least 1.
                    iNumDividersX = Math.Max(iNumDividersX, 1)
                    'Labels Eje X
                    If m_blnXAxis = True Then
                        Dim fStrF As StringFormat
                        fStrF = New StringFormat
                        fStrF.FormatFlags = StringFormatFlags.NoClip
                        fStrF.Alignment = StringAlignment.Far
                        ' 3D date labels repeat the 2D fixed date/time layout. They format with
                        ' the XAxisNumericFormat property rather than the field directly.
                        If Me.XAxisScaleMode = ScaleMode.SCALEMODE_FIXED_DATETIME Then
                            Dim dtmMaxX As DateTime
                            Dim lngMinX, lngRangeX As Long

                            lngMinX = m_XAxisScaleMinimumDateTime.Ticks
                            lngRangeX = m_XAxisScaleMaximumDateTime.Ticks - lngMinX
                            Dim i As Integer = 0
                            If m_blnXAxisLabelsRotated90 = True Then
                                For i = 0 To iNumDividersX
                                    dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                    Dim tx As String
                                    tx = (dtmMaxX).ToString(XAxisNumericFormat)
                                    Dim xSizeF As SizeF
                                    Dim XAxisHeight, XAxisMargin As Integer
                                    xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                    XAxisMargin = xSizeF.Width + 10
                                    XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                    XAxisHeight = xSizeF.Height
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2), r.Bottom + 10, XAxisMargin, XAxisHeight)

                                    _g.RotateTransform(270)
                                    _g.TranslateTransform(rCaption.Left - (XAxisHeight / 2), rCaption.Top + XAxisMargin, MatrixOrder.Append)

                                    rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                    _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                    _g.ResetTransform()

                                Next
                            ElseIf m_blnXAxisLabelsRotated = True Then
                                For i = 0 To iNumDividersX
                                    dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                    Dim tx As String
                                    tx = (dtmMaxX).ToString(XAxisNumericFormat)
                                    Dim xSizeF As SizeF
                                    Dim XAxisHeight, XAxisMargin As Integer
                                    xSizeF = _g.MeasureString(tx, m_XAxisValuesFont)
                                    XAxisMargin = xSizeF.Width + 10
                                    XAxisHeight = xSizeF.Height + 100
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - XAxisMargin / 1.4142, r.Bottom + 10 + (XAxisMargin / 1.4142), XAxisMargin, XAxisHeight)
                                    _g.RotateTransform(-45)
                                    _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                                    rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                    _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                    _g.ResetTransform()
                                Next
                            Else
                                fStrF.Alignment = StringAlignment.Center
                                i = 0
                                For i = 0 To iNumDividersX
                                    dtmMaxX = New DateTime(lngMinX + (i * lngRangeX / iNumDividersX))
                                    Dim tx As String
                                    tx = (dtmMaxX).ToString(XAxisNumericFormat)
                                    Dim xSizeF, xSizeFAcum As Double
                                    xSizeF = _g.MeasureString(tx, m_XAxisValuesFont).Width
                                    xSizeFAcum = Math.Max(xAcum, xSizeF)
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (i * p) + (xAcum / 2) - xSizeFAcum / 2, r.Bottom + 10, xSizeFAcum, 250)

                                    _g.DrawString(tx, m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                Next
                            End If

                        Else
                            ' 3D category labels step through the legend exactly as the 2D rotated
                            ' cases do. The counter b places the n-th drawn label in the n-th
                            ' slot, and xAcum/2 centres it in its column.
                            Dim i As Double
                            Dim b As Integer = 0
                            If m_blnXAxisLabelsRotated90 = True Then
                                For i = 0 To m_lngNumX - 1 Step iAcumDivX
                                    Dim XAxisHeight, XAxisMargin As Integer
                                    XAxisMargin = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width + 10
                                    XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                    XAxisHeight = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Height
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (b * p) + (xAcum / 2), r.Bottom + 10, XAxisMargin, XAxisHeight)

                                    _g.RotateTransform(270)
                                    _g.TranslateTransform(rCaption.Left - (XAxisHeight / 2), rCaption.Top + XAxisMargin, MatrixOrder.Append)

                                    rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                    _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                    _g.ResetTransform()
                                    b += 1
                                Next

                            ElseIf m_blnXAxisLabelsRotated = True Then
                                For i = 0 To m_lngNumX - 1 Step iAcumDivX
                                    Dim XAxisHeight, XAxisMargin As Integer
                                    XAxisMargin = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width + 10
                                    XAxisMargin = Math.Min(m_intXAxisHeight, XAxisMargin)
                                    XAxisHeight = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Height + 100
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (b * p) + (xAcum / 2) - XAxisMargin / 1.4142, r.Bottom + 10 + (XAxisMargin / 1.4142), XAxisMargin, XAxisHeight)
                                    _g.RotateTransform(-45)
                                    _g.TranslateTransform(rCaption.Left, rCaption.Top, MatrixOrder.Append)

                                    rCaption = New RectangleF(0, 0, rCaption.Width, rCaption.Height)
                                    _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                    _g.ResetTransform()
                                    b += 1
                                Next
                            Else
                                fStrF.Alignment = StringAlignment.Center
                                b = 0
                                ' Unrotated 3D labels get a box at least one column wide, widened
                                ' to the text width, centred on the column centre.
                                Dim xSizeF, xSizeFAcum As Double
                                For i = 0 To m_lngNumX - 1 Step iAcumDivX
                                    xSizeF = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width
                                    xSizeFAcum = Math.Max(xAcum, xSizeF)
                                    Dim rCaption As RectangleF
                                    rCaption = New RectangleF(r.Left + (b * p) + (xAcum / 2) - xSizeFAcum / 2, r.Bottom + 10, xSizeFAcum, 250)

                                    _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rCaption, fStrF)
                                    b += 1
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
        'Calculado AreaGrafico (r)
        m_rectChart = r
        'Paints background
        If m_arrSeries IsNot Nothing Then
            If Me.m_GridBackgroundImage IsNot Nothing Then
                ' A transparency above 0 works as an opacity percentage. The colour matrix keeps
                ' RGB and scales alpha by value/100, so 40 draws the image at 40 % opacity, and 0
                ' draws it unchanged.
                If m_GridBackgroundImageTransparency > 0 Then

                    Dim matrixItems As Single()() = {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, New Single() {0, 0, 0, m_GridBackgroundImageTransparency / 100, 0}, New Single() {0, 0, 0, 0, 1}}
                    Dim colorMatrix As ColorMatrix = New ColorMatrix(matrixItems)
                    Dim imageAtt As ImageAttributes = New ImageAttributes()
                    imageAtt.SetColorMatrix(colorMatrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)
                    Me._g.g.DrawImage(Me.m_GridBackgroundImage, r, 0, 0, Me.m_GridBackgroundImage.Width, Me.m_GridBackgroundImage.Height, GraphicsUnit.Pixel, imageAtt)
                Else
                    Me._g.g.DrawImage(Me.m_GridBackgroundImage, r)
                End If
            End If

            ' The frame is drawn for style numbers up to 100, for non-pie charts with value
            ' dividers. Its vertical sides use the Y colour and its horizontal sides the X colour.
            If m_lngStyle < 101 And m_blnIsPie() = False And Me.m_lngNumDividersY > 0 Then
                'Pinta rayas ejes solo si es eje
                Dim pVert As New Pen(m_YAxisColor)
                _g.DrawLine(pVert, r.Left, r.Top, r.Left, r.Bottom)
                _g.DrawLine(pVert, r.Right, r.Top, r.Right, r.Bottom)

                'EjeX
                pVert = New Pen(m_XAxisColor)

                'Pintamos en la pantalla superior e inferior de la grafica
                _g.DrawLine(pVert, r.Left, r.Top, r.Right, r.Top)
                _g.DrawLine(pVert, r.Left, r.Bottom, r.Right, r.Bottom)


                'Pintamos HScrollBar
                Me.HScrollBar1.Location = New Point(r.Left + 1, r.Bottom - Me.HScrollBar1.Size.Height)
                If r.Right - r.Left - 2 > 0 Then
                    Me.HScrollBar1.Size = New Size(r.Right - r.Left - 2, 15)
                End If
            End If

            'Pinta grafico
            If m_lngStyle < 100 Then
                ' Clipping to the plot rectangle keeps 2D series drawing off the axes and labels.
                ' 3D styles are not clipped, so their depth can extend past r. The clip is removed
                ' after drawing.
                _g.g.SetClip(r)
            End If

            ' One-dimensional series use the single-value chart styles. Every other dimension
            ' count goes to the XY and financial styles, which need a minimum number of values per
            ' point: 2 for XY and high-low, 3 for bubble and high-low-close, 4 for candlestick. A
            ' style not listed for its dimension count draws nothing.
            Select Case SeriesDimensions
                Case 1
                    Select Case m_lngStyle
                        Case STYLE2D3D.STYLE2D_BAR '0
                            'Pinta Gráfico Barras con Efecto 3D
                            m_DrawBarGraph(r)
                        Case STYLE2D3D.STYLE2D_ACUM '1
                            m_DrawAcumGraph(r)
                        Case STYLE2D3D.STYLE2D_ACUM_FIXED '2
                            m_DrawAcumFixedGraph(r)
                        Case STYLE2D3D.STYLE2D_LINE '3
                            m_DrawLineGraph(r)
                        Case STYLE2D3D.STYLE2D_SPLINE '4
                            m_DrawSplineGraph(r)
                        Case STYLE2D3D.STYLE2D_POINT '5
                            m_DrawPointGraph(r)
                        Case STYLE2D3D.STYLE2D_STACKED_AREA '6
                            m_DrawAreaGraph(r)
                        Case STYLE2D3D.STYLE2D_SPLINE_AREA '7
                            m_DrawSplineAreaGraph(r)
                        Case STYLE2D3D.STYLE2D_PIE '8
                            m_DrawPieGraph(r)
                        Case STYLE2D3D.STYLE3D_ACUM_BAR '9
                            m_DrawBarGraph3D(r)
                        Case STYLE2D3D.STYLE3D_STACKED_BAR '10
                            m_DrawStackedBarGraph3D(r)
                        Case STYLE2D3D.STYLE3D_STACKED_COLUMN '11
                            m_DrawStackedColumnGraph3D(r)
                        Case STYLE2D3D.STYLE3D_LINE '12
                            m_DrawLineGraph3d(r)
                        Case STYLE2D3D.STYLE3D_STACKED_AREA '13
                            m_DrawStackedAreaGraph3d(r)
                        Case STYLE2D3D.STYLE3D_COLUMN '14
                            m_DrawColumnGraph3D(r)
                        Case STYLE2D3D.STYLE3D_PIE '15
                            m_DrawPieGraph3d(r)
                        Case STYLE2D3D.STYLE2D_PYRAMID '16
                            m_DrawPyramidGraph(r)
                        Case STYLE2D3D.STYLE2D_PICTURES '17
                            m_DrawPictureGraph(r)
                        Case STYLE2D3D.STYLE2D_DOUGHNUT '18
                            m_DrawDoughnutGraph(r)
                        Case STYLE2D3D.STYLE3D_DOUGHNUT '19
                            m_DrawDoughnutGraph3d(r)
                        Case STYLE2D3D.STYLE2D_CYLINDER '20
                            m_DrawCylinderGraph(r)
                        Case STYLE2D3D.STYLE3D_CYLINDER
                            m_DrawCylinderGraph3D(r)
                        Case STYLE2D3D.STYLE3D_SPLINE 'MODIFICADO
                            m_DrawSplineGraph3D(r)
                        Case STYLE2D3D.STYLE3D_SPLINE_AREA 'MODIFICADO
                            m_DrawSplineArea3D(r)
                        Case STYLE2D3D.STYLE2D_ROUNDED_BAR
                            m_DrawRoundedBarGraph(r)
                        Case STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA
                            m_DrawSplineStackedArea3D(r)
                        Case STYLE2D3D.STYLE2D_RADAR
                            m_DrawRadarGraph(r)
                    End Select
                Case Else
                    Select Case m_lngStyle
                        Case STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                            ' Exit Select leaves the inner Select without drawing when the series
                            ' have too few dimensions, for example 0 or 1 here.
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawLineDateTimeGraph(r)
                        Case STYLE2D3D.STYLE2D_XY_DATETIME
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawScatterDateTimeGraph(r)
                        Case STYLE2D3D.STYLE2D_XY_LINE
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawScatterLines(r)
                        Case STYLE2D3D.STYLE2D_XY_SPLINE_DEV
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawScatterSplineDevGraph(r)
                        Case STYLE2D3D.STYLE2D_XY_SPLINE
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawScatterSplineGraph(r)
                        Case STYLE2D3D.STYLE2D_XY
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawScatterGraph(r)
                        Case STYLE2D3D.STYLE2D_BUBBLE
                            If SeriesDimensions < 3 Then Exit Select
                            m_DrawBubbleGraph(r)
                        Case STYLE2D3D.STYLE2D_HIGHLOW
                            If SeriesDimensions < 2 Then Exit Select
                            m_DrawHighLow(r)
                        Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                            If SeriesDimensions < 3 Then Exit Select
                            m_DrawHighLowClose(r)
                        Case STYLE2D3D.STYLE2D_CANDLESTICK
                            If SeriesDimensions < 4 Then Exit Select
                            m_DrawCandleStick(r)
                    End Select
            End Select
            _g.g.ResetClip()
        End If

        ' Indicators are drawn for any array. An empty one gives UBound -1, so the loop does not
        ' run.
        If IsArray(m_YAxisIndicators) Then
            'Draws YAxisIndicators
            Dim i As Integer
            Dim fStrF As StringFormat
            fStrF = New StringFormat
            fStrF.Alignment = StringAlignment.Center
            fStrF.LineAlignment = StringAlignment.Center

            Dim yMiddleAxis, yIndicator As Integer
            ' The middle-axis terms cancel, so each line lands at r.Bottom - (value -
            ' min)/range·h. For example, min 0, range 100, height 200, bottom 250 and value 25
            ' give y 200, rounded to Integer.
            yMiddleAxis = r.Bottom - ((m_dblSeriesMiddleY / Me.m_dblSeriesRangeY) * r.Height)
            For i = 0 To UBound(m_YAxisIndicators)
                yIndicator = (((m_YAxisIndicators(i).Value - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / Me.m_dblSeriesRangeY) * r.Height)
                _g.DrawLine(m_YAxisIndicators(i).LineStyle, r.Left, yMiddleAxis - yIndicator, r.Right, yMiddleAxis - yIndicator)
                If m_YAxisIndicators(i).Caption <> "" Then
                    Dim rCaption As RectangleF
                    ' Indicator captions go beside the left labels only for a left axis. Right and
                    ' both-sides placements put them right of the plot, 10 px narrower than the
                    ' label column.
                    If m_YAxisLocation = StyleYaxisLocation.STYLEYAXISLOCATION_LEFT Then
                        rCaption = New RectangleF(r.Left - m_YAxisCurrentWidth - 5, yMiddleAxis - yIndicator - 10, m_YAxisCurrentWidth, 20)
                    Else
                        rCaption = New RectangleF(r.Right + 5, yMiddleAxis - yIndicator - 10, m_YAxisCurrentWidth - 10, 20)
                    End If
                    ' A rounded-square caption style first paints a rounded background in the
                    ' caption's colours. The text is then centred in the same 20 px box.
                    If m_YAxisIndicators(i).CaptionStyle = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE Then
                        Dim r1 As RoundedRectangle
                        r1 = New RoundedRectangle(_g, rCaption, 0.7F)
                        r1.Render(m_YAxisIndicators(i).CaptionColor, m_YAxisIndicators(i).CaptionBackColor)
                    End If
                    _g.DrawString(m_YAxisIndicators(i).Caption, m_YAxisIndicators(i).CaptionFont, New SolidBrush(m_YAxisIndicators(i).CaptionColor), rCaption, fStrF)
                End If
            Next
        End If

        'Paint eje X on Evolution Style
        If m_blnIsPie() = False And Me.m_lngStyle < 100 Then
            ' The surface fill applies only when the value range crosses zero, meaning min below 0
            ' and max above 0.
            If m_blnSurface = True Then
                If Me.m_dblSeriesMinY < 0 And Me.m_dblSeriesMaxY > 0 Then
                    Dim yMiddleAxis, zeroVal As Integer
                    yMiddleAxis = r.Bottom - ((m_dblSeriesMiddleY / Me.m_dblSeriesRangeY) * r.Height)
                    ' As with the indicators, zeroVal reduces to r.Bottom - (0 - min)/range·h. For
                    ' example, min -50, range 200, height 200 and bottom 250 give 200. The area
                    ' from that line to the bottom is filled, and a line is drawn along zero.
                    zeroVal = yMiddleAxis - (((0 - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height - (((m_dblSeriesMiddleY / Me.m_dblSeriesRangeY) * r.Height)))
                    Dim r1 As RectangleF
                    r1 = New RectangleF(r.Left, zeroVal, r.Width, r.Bottom - zeroVal)
                    _g.FillRectangle(m_SurfaceBrushStyle, r1)
                    _g.DrawLine(m_penBlack, r.Left, zeroVal, r.Right, zeroVal)
                End If
            End If
        End If


        'Paint Calculations
        If Me.m_CalculationStyle <> CALCULATION.CALCULATION_NONE And (m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Or m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR) Then
            m_DrawCalculationVertical(r)
        End If

        'Paint Values
        If m_blnShowValues = True Then

            ' The first argument is False for line, point, spline and spline-area styles and True
            ' for all others. The renderer also gets the plot rectangle, the selected items and
            ' this control.
            m_vcc.Render((m_lngStyle <> STYLE2D3D.STYLE2D_LINE) And (m_lngStyle <> STYLE2D3D.STYLE2D_POINT) _
            And (m_lngStyle <> STYLE2D3D.STYLE2D_SPLINE) And (m_lngStyle <> STYLE2D3D.STYLE3D_LINE) _
            And (m_lngStyle <> STYLE2D3D.STYLE3D_SPLINE) And (m_lngStyle <> STYLE2D3D.STYLE3D_SPLINE_AREA) And (m_lngStyle <> STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA), _
            r, m_ItemsSelected, Me)


        End If
    End Sub


End Class
