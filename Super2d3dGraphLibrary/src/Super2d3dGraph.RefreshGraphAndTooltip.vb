' Renders the whole chart onto the control's drawing surface `_g` and then overlays the hot-spot
' tooltip. `m_RefreshGraph` starts from a plot rectangle inside the margins and shrinks it in
' steps, for the title, the side legends, the data table and then the remaining legend positions.
' It then hands that rectangle to a renderer chosen by chart style and places the legend and data
' table in the space that was removed. When there is more than one chart it passes the work to the
' composite renderer, guarded by `m_blnCompositing`. After drawing it adds markers, the selection
' and the tooltip through `RefreshSelectionAndTooltip`. If zoom is on, the user's axis limits are
' swapped for zoomed ones during drawing and put back at the end.
Imports System, System.Collections
Imports System.Drawing, System.Drawing.Drawing2D, System.ComponentModel, System.Windows.Forms
Imports System.Runtime.InteropServices, System.Text, System.Xml
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Text


Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl

    Implements ICloneable

#Region "Variables"


    'gráficos compuestos

    'cross, selection y tooltip

#End Region

#Region "Refresco del gráfico"
    ''' <summary>
    ''' Draws one full refresh. Measuring, layout and drawing all go through `_g`, so
    ''' `PrepareGraphicsContext` must run before anything else.
    ''' </summary>
    <Description("Refresco del gráfico; esta función llama a las demás")> _
    Private Sub m_RefreshGraph(ByRef m_surface As Bitmap)
      
        'para gráficos compuestos
        Dim dtXAxisScaleMaximumDateTime_Original As DateTime
        ' These locals hold the user's axis limits while `m_ZoomApply` overwrites the fields. They
        ' are written back after the Try block, and that restore also runs when an
        ' `ApplicationException` is caught and ignored.
        Dim dtXAxisScaleMinimumDateTime_Original As DateTime
        Dim dblfXAxisScaleMaximumNumeric_Original As Double
        Dim dblfXAxisScaleMinimumNumeric_Original As Double
        Dim dblfYAxisScaleMaximum_Original As Double
        Dim dblfYAxisScaleMinimum_Original As Double
        Dim dblfZAxisScaleMaximumNumeric_Original As Double
        Dim dblfZAxisScaleMinimumNumeric_Original As Double

        Try
            PrepareGraphicsContext()
            ' The canvas size is read once here, and every later rectangle, such as the border,
            ' the centered legends and the data table position, is computed from it.
            Dim intWidth As Integer = _g.width
            Dim intHeight As Integer = _g.height


            If m_ZoomEnabled Then
                'Guardamos los valores originales, los valores zoomeados son temporales
                'y no tienen que afectar al usuario

                dtXAxisScaleMaximumDateTime_Original = m_XAxisScaleMaximumDateTime
                dtXAxisScaleMinimumDateTime_Original = m_XAxisScaleMinimumDateTime
                dblfXAxisScaleMaximumNumeric_Original = m_XAxisScaleMaximumNumeric
                dblfXAxisScaleMinimumNumeric_Original = m_XAxisScaleMinimumNumeric
                dblfYAxisScaleMaximum_Original = m_YAxisScaleMaximum
                dblfYAxisScaleMinimum_Original = m_YAxisScaleMinimum
                dblfZAxisScaleMaximumNumeric_Original = m_ZAxisScaleMaximumNumeric
                dblfZAxisScaleMinimumNumeric_Original = m_ZAxisScaleMinimumNumeric
                ' This changes the shared scale fields to the zoomed window, so every renderer
                ' called below sees the zoomed limits without being aware of zoom.
                m_ZoomApply()
            End If

            ' Only the non-composite pass validates parameters and paints the background, so a
            ' composite pass adds to what is already on the surface.
            If m_blnCompositeMode = False Then
                ValidateParameters()
                m_DrawBackground()
            End If


            ' Raised after the background but before the title and series, so handlers draw
            ' beneath the chart content.
            RaiseEvent BeginPaint(_g)

            Dim intLegendHeight As Integer
            Dim intTableHeight As Integer
            Dim NewSize As Rectangle
            Dim intmaxlegendwidth As Integer
            ' For example, a 600x400 canvas with all margins at 10 gives a starting plot rectangle
            ' of (10,10,580,380).
            Dim rectPlotArea As New Rectangle(m_intMarginLeft, m_intMarginTop, intWidth - m_intMarginLeft - m_intMarginRight, intHeight - m_intMarginBottom - m_intMarginTop)

            If m_blnLegend Then
                ' The legend row height comes from measuring a single character in the legend
                ' font.
                m_intLegendHeight = _g.MeasureString("A", m_LegendFont).Height
                ' Top-center and bottom-center legends take one row plus the inner padding of
                ' vertical space. Other alignments use the full legend height from
                ' `m_intLegendMaxHeight`. With the legend off, `intLegendHeight` stays 0.
                If (m_LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER Or m_LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER) Then
                    intLegendHeight = m_intLegendHeight
                    intLegendHeight += m_LegendInnerPadding
                Else
                    intLegendHeight = m_intLegendMaxHeight() 'necesitamos esto para no restar parte del gráfico
                End If
            End If


            ' The title strip is as wide as the plot and 5 pixels taller than the measured text.
            Dim lngTitleHeight As Long = _g.MeasureString(m_strTitle, m_TitleFont).Height
            Dim rectTitle As New RectangleF(rectPlotArea.Left, rectPlotArea.Top, rectPlotArea.Width, lngTitleHeight + 5)
            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' Without an activated license the title is always drawn with a purchase notice
            ' appended, even when the title is empty. With a license it is drawn only when
            ' non-empty. Composite passes never draw it.
            If m_LicenseActivated = False Then
                If m_blnCompositeMode = False Then _
                    _g.DrawString(m_strTitle & " (purchase at www.zalsazo.com)", m_TitleFont, New SolidBrush(m_TitleColor), rectTitle, sf)
            Else
                If m_strTitle <> "" Then
                    If m_blnCompositeMode = False Then _
                        _g.DrawString(m_strTitle, m_TitleFont, New SolidBrush(m_TitleColor), rectTitle, sf)
                End If
            End If
            ' The plot top moves to 20 pixels below the title strip whether or not a title was
            ' drawn. For example, a title height of 16 at top 10 ends the strip at 31, so the plot
            ' starts at 51.
            rectPlotArea = Rectangle.FromLTRB(rectPlotArea.Left, rectTitle.Bottom + 20, rectPlotArea.Right, rectPlotArea.Bottom)

            ' While the flag is set, a nested call to this method skips this branch and takes the
            ' single-chart path. `Finally` clears the flag even if compositing throws, so later
            ' refreshes are not locked into single-chart mode.
            If m_Charts.Count > 1 And Not m_blnCompositing Then
                m_blnCompositing = True
                Try
                    Me.m_RefreshComposite()
                Finally
                    m_blnCompositing = False
                End Try
            ElseIf IsArray(m_arrSeries) Then

                'dibujamos la leyenda
                If m_blnLegend Then
                    ' The side legend width is the widest legend entry plus 35, plus the inner
                    ' padding. `intmaxlegendwidth` is reused later to place the side legends.
                    intmaxlegendwidth = m_intLegendMaxWidth() + 35 + m_LegendInnerPadding
                    ' Bottom-left and bottom-right legends take their width before the data table
                    ' is sized. The other side alignments take theirs after the table, in the
                    ' second Select.
                    Select Case m_LegendAlignment
                        Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
                            rectPlotArea = New Rectangle(rectPlotArea.Left + intmaxlegendwidth, rectPlotArea.Top, rectPlotArea.Width - intmaxlegendwidth, rectPlotArea.Height)
                        Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
                            rectPlotArea = New Rectangle(rectPlotArea.Left, rectPlotArea.Top, rectPlotArea.Width - intmaxlegendwidth, rectPlotArea.Height)
                    End Select
                End If

                If m_blnDataTable Then

                    ' A Gantt table has one row per item legend entry plus a header row. Each row
                    ' is the measured text height plus 5.
                    If m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
                        If m_arrItemsLegend.Length > 0 Then
                            Dim intDataTableRowHeight As Integer = _g.MeasureString(m_arrItemsLegend(0), m_DataTableFont).Height
                            intTableHeight = (intDataTableRowHeight + 5) * (m_arrItemsLegend.Length + 1)
                        End If
                    Else
                        ' Other styles have one row for each series across all charts. An extra
                        ' header row is added for pie styles, or when the item legend is enabled
                        ' and has more than one entry, because `And` binds tighter than `Or`. For
                        ' example, a row height of 14 with 3 series and a header gives 19 × 4 =
                        ' 76, then 101 after the 25 added below.
                        Dim intDataTableRowHeight As Integer = _g.MeasureString(m_arrSeriesLegend(0), m_DataTableFont).Height
                        intTableHeight = (intDataTableRowHeight + 5) * m_intNumSeries()

                        If IsArray(m_arrItemsLegend) Then
                            If m_blnIsPie() = True Or UBound(m_arrItemsLegend) > 0 And m_blnItemsLegend Then intTableHeight = (intDataTableRowHeight + 5) * (m_intNumSeries() + 1)
                        End If
                    End If

                    intTableHeight += 25 'un mínimo extra para el título
                    ' The height is stored in `m_DataTableHeight` so other code can read the table
                    ' size used for this refresh.
                    m_DataTableHeight = intTableHeight
                    ' The plot height never falls below 30. Because the render check below
                    ' requires more than 30, a table that uses up all the height leaves the plot
                    ' undrawn.
                    rectPlotArea = New Rectangle(rectPlotArea.Left, rectPlotArea.Top, rectPlotArea.Width, Math.Max(rectPlotArea.Height - intTableHeight, 30))
                End If

                If m_blnLegend Then
                    Select Case m_LegendAlignment
                        Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
                            ' Top-center moves the plot down by the legend height, and
                            ' bottom-center only shortens it. Side alignments take the legend
                            ' width from the right edge, or from the left edge by shifting it.
                            rectPlotArea = New Rectangle(rectPlotArea.Left, rectPlotArea.Top + intLegendHeight, rectPlotArea.Width, rectPlotArea.Height - intLegendHeight)
                        Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
                            rectPlotArea = New Rectangle(rectPlotArea.Left, rectPlotArea.Top, rectPlotArea.Width, rectPlotArea.Height - intLegendHeight)
                        Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT, STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
                            rectPlotArea = New Rectangle(rectPlotArea.Left, rectPlotArea.Top, rectPlotArea.Width - intmaxlegendwidth, rectPlotArea.Height)
                        Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT, STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
                            rectPlotArea = New Rectangle(rectPlotArea.Left + intmaxlegendwidth, rectPlotArea.Top, rectPlotArea.Width - intmaxlegendwidth, rectPlotArea.Height)
                    End Select
                End If


                'miramos si tenemos datos para el gráfico
                If (rectPlotArea.Height > 30 And rectPlotArea.Width > 80) And m_lngNumX > 0 Then

                    'ajustamos la posición de inicio del eje (y)
                    'calculamos el centro para las columnas
                    If Me.m_XAxisDirection = 1 Then
                        ' With direction 1 an axis starts at its origin. Any other value starts it
                        ' at the far edge, so the axis runs in reverse. The Z axis is measured
                        ' along the width.
                        m_XAxisStart = 0
                    Else
                        m_XAxisStart = rectPlotArea.Width
                    End If

                    If Me.m_YAxisDirection = 1 Then
                        m_YAxisStart = 0
                    Else
                        m_YAxisStart = rectPlotArea.Height
                    End If

                    If Me.m_ZAxisDirection = 1 Then
                        m_ZAxisStart = 0
                    Else
                        m_ZAxisStart = rectPlotArea.Width
                    End If


                    ' Each style group has its own renderer, and any style not listed here is
                    ' drawn by the vertical renderer.
                    Select Case m_lngStyle
                        Case STYLE2D3D.STYLE2D_HORIZONTAL_BAR, STYLE2D3D.STYLE2D_TORNADO
                            m_RefreshGraphHorizontal(rectPlotArea)
                        Case STYLE2D3D.STYLE2D_GAUGE
                            m_RefreshGraphGauge(rectPlotArea)

                        Case STYLE2D3D.STYLE2D_GANTT
                            m_RefreshGraphGantt(rectPlotArea)

                        Case STYLE2D3D.STYLE2D_RADAR
                            m_RefreshGraphRadar(rectPlotArea)

                        Case STYLE2D3D.STYLE3D_XYZ_LINE, STYLE2D3D.STYLE3D_XYZ_SCATTER, STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE, STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
                            m_RefreshGraphXYZ(rectPlotArea)

                        Case Else
                            'vertical
                            m_RefreshGraphVertical(rectPlotArea)
                    End Select


                End If


                'draw legend
                If m_blnCompositeMode = False Then
                    ' The legend is drawn only when there are X values, and never in a composite
                    ' pass.
                    If m_blnLegend And m_lngNumX > 0 Then

                        ' Middle legends are centered vertically on the plot, but never higher
                        ' than y=20. For example, a plot with top 50 and height 300 and a legend
                        ' height of 60 gives 50 + 150 − 30 = 170.
                        Dim intLegendCenter As Integer = Math.Max((rectPlotArea.Top + rectPlotArea.Height / 2 - intLegendHeight / 2), 20)

                        Select Case m_LegendAlignment
                            Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
                                ' Side legends go in the strip taken from the plot earlier, offset
                                ' by the padding. The center alignments span the whole canvas
                                ' width just above or below the plot.
                                NewSize = New Rectangle(rectPlotArea.Right + m_LegendInnerPadding, rectPlotArea.Bottom - intLegendHeight, intmaxlegendwidth - m_LegendInnerPadding, intLegendHeight)
                                m_DrawLegendVertical(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
                                NewSize = New Rectangle((rectPlotArea.Left - intmaxlegendwidth), rectPlotArea.Bottom - intLegendHeight, intmaxlegendwidth - m_LegendInnerPadding, intLegendHeight)
                                m_DrawLegendVertical(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
                                NewSize = New Rectangle(0, rectPlotArea.Bottom + m_LegendInnerPadding, intWidth, intLegendHeight - m_LegendInnerPadding)
                                m_DrawLegendHorizontal(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
                                NewSize = New Rectangle(rectPlotArea.Right + m_LegendInnerPadding, intLegendCenter, intmaxlegendwidth - m_LegendInnerPadding, intLegendHeight)
                                m_DrawLegendVertical(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
                                NewSize = New Rectangle((rectPlotArea.Left - intmaxlegendwidth), intLegendCenter, intmaxlegendwidth - m_LegendInnerPadding, intLegendHeight)
                                m_DrawLegendVertical(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT
                                NewSize = New Rectangle(rectPlotArea.Left - intmaxlegendwidth, rectPlotArea.Top, intmaxlegendwidth, intLegendHeight)
                                m_DrawLegendVertical(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT
                                NewSize = New Rectangle((rectPlotArea.Right + m_LegendInnerPadding), rectPlotArea.Top, intmaxlegendwidth - m_LegendInnerPadding, intLegendHeight)
                                m_DrawLegendVertical(NewSize)

                            Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
                                NewSize = New Rectangle(0, rectPlotArea.Top - intLegendHeight, intWidth, intLegendHeight - m_LegendInnerPadding)
                                m_DrawLegendHorizontal(NewSize)

                        End Select
                    End If


                    If m_blnDataTable And m_lngNumX > 0 Then
                        If m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
                            ' The data table sits 10 pixels above the canvas bottom and is 20
                            ' pixels narrower than the plot. For Gantt, 10 is also taken off its
                            ' height.
                            m_DrawDataTableGantt(New Rectangle(rectPlotArea.Left, intHeight - intTableHeight - 10, rectPlotArea.Width - 20, intTableHeight - 10))
                        Else
                            m_DrawDataTable(New Rectangle(rectPlotArea.Left, intHeight - intTableHeight - 10, rectPlotArea.Width - 20, intTableHeight))

                        End If
                    End If
                End If


            Else
                ' With no series array, the selection object is cleared so
                ' `RefreshSelectionAndTooltip` skips highlighting.
                m_vcc = Nothing
            End If

            'dibujamos el borde principal (no forma parte de ningún gráfico)
            If Not m_blnCompositing Then
                ' The 5-pixel frame is drawn only by the outermost pass, so charts drawn during
                ' compositing do not each add a border.
                _g.DrawRectangle(New Pen(New SolidBrush(m_BorderColor), 5), New Rectangle(0, 0, intWidth, intHeight))

                If m_LicenseActivated = False Then
                    ' The trial badge gets a new random position inside the plot only when the
                    ' counter is 0. The counter counts 0 to 20 and wraps, so the badge moves once
                    ' every 21 refreshes.
                    If m_trialCounter = 0 Then
                        m_trialX = Int(Rnd() * rectPlotArea.Width * 0.75) + rectPlotArea.Left
                        m_trialY = Int(Rnd() * rectPlotArea.Height) + rectPlotArea.Top + 25
                    End If
                    m_trialCounter += 1
                    If m_trialCounter > 20 Then m_trialCounter = 0

                    ' A white rectangle 4 pixels larger on each side, 113x38 around the 105x30 red
                    ' box, frames the badge.
                    _g.FillRectangle(New SolidBrush(Color.White), New RectangleF(m_trialX - 4, m_trialY - 4, 113, 38))
                    _g.FillRectangle(New SolidBrush(Color.Red), New RectangleF(m_trialX, m_trialY, 105, 30))
                    _g.DrawString("Trial Edition", New Font("Verdana", 12, FontStyle.Bold, GraphicsUnit.Point), New SolidBrush(Color.White), m_trialX + 4, m_trialY + 4)
                    _g.DrawString("www.zalsazo.com", New Font("Verdana", 8, FontStyle.Regular, GraphicsUnit.Point), New SolidBrush(Color.Yellow), m_trialX + 4, m_trialY + 18)
                End If

            End If
            ' Markers come first, then the selection and tooltip, then the front layer. This order
            ' puts the tooltip above the series but under the front layer.
            Me.AdditionalMarkersManager.DrawAdditionalMarkers()
            RefreshSelectionAndTooltip()
            If Not m_blnCompositing Then
                If Not m_blnCompositeMode Then
                    m_DrawFrontLayer()
                End If

                'cuando pintamos en el bitmap, le indicamos al Control que refresque
                Me.Invalidate()
            End If

        Catch ex As System.ApplicationException


        End Try

        ' Restores the user's limits after drawing with the zoomed ones. `m_DoCalc` then
        ' recomputes the values derived from the scales, so nothing keeps the zoomed state.
        If m_ZoomEnabled Then
            'Recupera los valores originales, los que serian sobre los que realmente afectaria el zoom siempre y cuando dejara alguna huella

            m_XAxisScaleMaximumDateTime = dtXAxisScaleMaximumDateTime_Original
            m_XAxisScaleMinimumDateTime = dtXAxisScaleMinimumDateTime_Original
            m_XAxisScaleMaximumNumeric = dblfXAxisScaleMaximumNumeric_Original
            m_XAxisScaleMinimumNumeric = dblfXAxisScaleMinimumNumeric_Original
            m_YAxisScaleMaximum = dblfYAxisScaleMaximum_Original
            m_YAxisScaleMinimum = dblfYAxisScaleMinimum_Original
            m_ZAxisScaleMaximumNumeric = dblfZAxisScaleMaximumNumeric_Original
            m_ZAxisScaleMinimumNumeric = dblfZAxisScaleMinimumNumeric_Original
            m_DoCalc()
        End If

    End Sub


    ''' <summary>
    ''' Also callable from elsewhere in the assembly to redraw just the overlay. The selection
    ''' highlight draws whenever `m_vcc` exists, but the tooltip and `AfterPaint` are limited to
    ''' non-composite passes so they appear once.
    ''' </summary>
    Friend Sub RefreshSelectionAndTooltip()
        If Not m_vcc Is Nothing Then
            m_vcc.HighlightSelection(Me)
        End If

        If Not m_blnCompositing Then
            m_RefreshGraphShowToolTip(m_rectChart)
            RaiseEvent AfterPaint(_g)
        End If
    End Sub


    ''' <summary>
    ''' Draws the hot-spot outline, crosshair and label for the current `m_caption` inside plot
    ''' rectangle `r`. With no caption it draws nothing, and any exception ends the tooltip
    ''' silently.
    ''' </summary>
    Private Sub m_RefreshGraphShowToolTip(ByVal r As Rectangle)
        If Not m_caption Is Nothing Then
            Dim myFont As Font
            Dim myHeight As Integer
            Dim myDefinitiveHotSpotPath() As PointF
            Dim hs_left As Boolean


            Try

                If m_HotSpotOutlineEnabled Then
                    ' A caption with a non-zero rectangle width has a shape path that gets
                    ' outlined. A zero width means a single point, and only dotted styles then get
                    ' a filled circle 2 pixels wider than the point.
                    If m_caption.RECT.Width <> 0.0# Then
                        _g.DrawPath(m_HotSpotOutlineStyle, m_caption.PATH)
                    Else 'puntos
                        If m_blnIsDotty() Then
                            ' For example, `PointSize` 6 at hot spot (100,50) gives the circle box
                            ' (96,46,8,8).
                            _g.FillEllipse(New SolidBrush(m_HotSpotOutlineStyle.Color), New Rectangle(CInt(m_caption.X_HotSpot - m_PointSize / 2 - 1), CInt(m_caption.Y_HotSpot - m_PointSize / 2 - 1), m_PointSize + 2, m_PointSize + 2))
                            _g.DrawEllipse(New Pen(m_BorderColor), New Rectangle(CInt(m_caption.X_HotSpot - m_PointSize / 2 - 1), CInt(m_caption.Y_HotSpot - m_PointSize / 2 - 1), m_PointSize + 2, m_PointSize + 2))
                        End If
                    End If
                End If

                ' The crosshair is skipped for pies. The horizontal line extends past the plot by
                ' the Y tick length on both sides, and the vertical line runs 5 pixels below the
                ' plot bottom.
                If m_HotSpotCross And Not m_blnIsPie() Then 'encontramos el punto
                    _g.DrawLine(m_HotSpotCrossLineStyle, r.Left - m_YAxisTickLength, m_caption.Y_HotSpot - 1, r.Right + m_YAxisTickLength, m_caption.Y_HotSpot - 1) 'dibuja línea horizontal
                    _g.DrawLine(m_HotSpotCrossLineStyle, m_caption.X_HotSpot, r.Top, m_caption.X_HotSpot, r.Bottom + 5) 'dibuja línea vertical
                End If

                If m_HotSpotLabelEnabled Then
                    Dim strCaption As String
                    ' The caption object's default member formats its value with the hot-spot
                    ' numeric format.
                    strCaption = m_caption(m_HotSpotNumericFormat)
                    ' A per-point template overrides the caption. "$$y" takes the raw numeric
                    ' value, otherwise "$$" takes the formatted caption, e.g. "Sales: $$" becomes
                    ' "Sales: 1,200". Text without "$$" replaces the caption. With no templates set
                    ' the caption shows; with no entry for this index the Catch below ends the tooltip.
                    Dim txt As String = If(m_HotSpotToolTips Is Nothing, "", m_HotSpotToolTips(m_caption.seriesIndex)(m_caption.itemIndex))
                    If txt <> "" Then
                        If txt.IndexOf("$$") >= 0 Then
                            If txt.IndexOf("$$y") >= 0 Then
                                strCaption = txt.Replace("$$y", m_caption.ValueNumeric)
                            Else
                                strCaption = txt.Replace("$$", strCaption)
                            End If
                        Else
                            strCaption = txt
                        End If
                    End If
                    ' The label uses a bold italic copy of the values font, which is disposed once
                    ' the label is drawn.
                    myFont = New Font(m_ValuesFont, FontStyle.Bold Or FontStyle.Italic)
                    Dim sizeTexto As SizeF = _g.MeasureString(strCaption, myFont)
                    Dim mySize As Integer = sizeTexto.Width
                    myHeight = sizeTexto.Height
                    ' The label flips to the left of the point when it would pass `r.Right` on the
                    ' right and fits to the left of x=0. For example, X=500, text width 80 and
                    ' `r.Right` 560 gives 605 > 560 and 420 >= 0, so it goes left.
                    hs_left = (m_caption.X_HotSpot + mySize + 25 > r.Right And m_caption.X_HotSpot - mySize >= 0)

                    If hs_left Then
                        ' Seven points trace a box with an arrow. Points 0 to 3 are the box
                        ' corners, and points 4 to 6 form a notch whose tip touches the hot spot
                        ' at (X, Y−1).
                        ReDim myDefinitiveHotSpotPath(6)
                        myDefinitiveHotSpotPath(0) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot - 11)
                        myDefinitiveHotSpotPath(1) = New PointF(m_caption.X_HotSpot - mySize - 25, m_caption.Y_HotSpot - 11)
                        myDefinitiveHotSpotPath(2) = New PointF(m_caption.X_HotSpot - mySize - 25, m_caption.Y_HotSpot + myHeight - 5)
                        myDefinitiveHotSpotPath(3) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot + myHeight - 5)
                        myDefinitiveHotSpotPath(4) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot + 4)
                        myDefinitiveHotSpotPath(5) = New PointF(m_caption.X_HotSpot, m_caption.Y_HotSpot - 1)
                        myDefinitiveHotSpotPath(6) = New PointF(m_caption.X_HotSpot - 15, m_caption.Y_HotSpot - 6)
                    Else
                        ReDim myDefinitiveHotSpotPath(6)
                        ' The mirrored shape on the right starts the box 20 pixels right of the
                        ' point and puts the arrow tip 5 pixels to its right.
                        myDefinitiveHotSpotPath(0) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot - 11)
                        myDefinitiveHotSpotPath(1) = New PointF(m_caption.X_HotSpot + mySize + 30, m_caption.Y_HotSpot - 11)
                        myDefinitiveHotSpotPath(2) = New PointF(m_caption.X_HotSpot + mySize + 30, m_caption.Y_HotSpot + myHeight - 5)
                        myDefinitiveHotSpotPath(3) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot + myHeight - 5)
                        myDefinitiveHotSpotPath(4) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot + 4)
                        myDefinitiveHotSpotPath(5) = New PointF(m_caption.X_HotSpot + 5, m_caption.Y_HotSpot - 1)
                        myDefinitiveHotSpotPath(6) = New PointF(m_caption.X_HotSpot + 20, m_caption.Y_HotSpot - 6)
                    End If

                    ' The classic style draws a translucent shadow by shifting the transform by
                    ' (3,3), then the filled box, border and text. `ResetTransform` returns `_g`
                    ' to identity, not to any earlier transform.
                    If m_HotSpotLabelStyle = HOTSPOT_LABEL_STYLE.CLASSIC Then
                        Using path As New GraphicsPath, shadowBrush As New SolidBrush(Color.FromArgb(64, 0, 0, 0)), backBrush As New SolidBrush(m_HotSpotBackColor), borderPen As New Pen(m_BorderColor), textBrush As New SolidBrush(m_HotSpotColor)
                        path.AddPolygon(myDefinitiveHotSpotPath)

                        _g.TranslateTransform(3, 3)
                        _g.FillPath(shadowBrush, path)
                        _g.ResetTransform()

                        _g.FillPolygon(backBrush, myDefinitiveHotSpotPath)
                        _g.DrawPolygon(borderPen, myDefinitiveHotSpotPath)

                        If hs_left Then
                            _g.DrawString(strCaption, myFont, textBrush, m_caption.X_HotSpot - mySize - 20, m_caption.Y_HotSpot - 8)
                        Else
                            _g.DrawString(strCaption, myFont, textBrush, m_caption.X_HotSpot + 25, m_caption.Y_HotSpot - 8)
                        End If
                        End Using
                    ElseIf m_HotSpotLabelStyle = HOTSPOT_LABEL_STYLE.ROUNDED_RECTANGLE Then
                        ' The rounded style hands off to `DrawLabel`. The X offset is subtracted
                        ' on both sides and the Y offset is added.
                        If hs_left Then
                            DrawLabel(strCaption, New PointF(m_caption.X_HotSpot - mySize - 15 - Me.m_HotSpotLabelOffset.X, m_caption.Y_HotSpot - 8 + Me.m_HotSpotLabelOffset.Y), myFont, m_HotSpotColor, m_HotSpotBackColor, m_BorderColor, m_HotSpotLabelShadowOffset, m_HotSpotLabelShadowColor)
                        Else
                            DrawLabel(strCaption, New PointF(m_caption.X_HotSpot + 12 + -Me.m_HotSpotLabelOffset.X, m_caption.Y_HotSpot - 8 + Me.m_HotSpotLabelOffset.Y), myFont, m_HotSpotColor, m_HotSpotBackColor, m_BorderColor, m_HotSpotLabelShadowOffset, m_HotSpotLabelShadowColor)
                        End If
                    End If
                    myFont.Dispose()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds up the series lengths of every chart in the 1-based `m_Charts` collection, giving 0
    ''' when there are no charts. The data table uses this to size its rows.
    ''' </summary>
    Private Function m_intNumSeries() As Integer
        Dim intNumSeries As Integer = 0

        For I = 1 To m_Charts.Count()
            intNumSeries += m_Charts(I).Series.Length()
        Next

        Return intNumSeries
    End Function

#End Region

    ''' <summary>
    ''' True only for the 2D and 3D pie and doughnut styles, judged from `m_lngStyle` alone.
    ''' </summary>
    Public ReadOnly Property IsPie() As Boolean
        Get
            IsPie = (m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or m_lngStyle = STYLE2D3D.STYLE2D_PIE Or m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT Or m_lngStyle = STYLE2D3D.STYLE3D_PIE)
        End Get
    End Property

End Class
