' Lays out and paints a Gantt-style chart, fills missing per-series and per-item settings with
' defaults, and draws several charts onto one shared bitmap. m_RefreshComposite checks the child
' charts and takes the widest left and right Y-axis widths across the charts. It then renders this
' chart through m_RefreshGraph(True), copies the resulting inner plot rectangle, zoom, ranges,
' angles and margins into each other chart, and has each one draw onto the same Image through
' RefreshChart. m_RefreshGraph reuses one bitmap surface until the control size or resolution
' changes. m_RefreshGraphGantt shrinks the rectangle r step by step for titles, axis gutters and
' labels, stores the final plot area in m_rectChart and passes it to m_DrawGanttGraph.
Option Explicit On

Imports System.ComponentModel
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Text

Partial Public Class Super2d3dGraph
    Inherits UserControl

#Region "Declaraciones"

    'Estilo del gráfico (2D, 2D con relieve, 3D)

    'Contiene los arrays de puntos

    'Imagen principal del gráfico


    'Contiene la leyenda del eje X

    'Cuántos valores tiene el eje X


    'Indica si se mostrarán los valores

    'Estilo de localización de los captions

    'Indica la resolución del gráfico (por defecto 96)

    '¿Debemos auto-refrescar el gráfico?

    'Maneja el estilo los fondos de las paredes en el caso 2D

    'Color de fondo principal de las paredes en el caso 2D

    'Color de fondo secundario de las paredes en el caso 2D
    'Si coincide con el principal, no existe tal color secundario


    'Indica si las etiquetas del eje X se mostrarán rotadas

    'Indica si las etiquetas del eje Y se mostrarán rotadas

    'Rotación del eje X si este está rotado

    'Clase auciliar que gestiona los captions

    'Clase que se usa para gestionar todo lo referente a dibujado





#End Region


#Region "Gantt"

    ''' <summary>
    ''' Each block below trims r in turn: Y title, Y-axis gutters, X title, X labels. The order
    ''' matters because later blocks measure and place text against the already-reduced r. The
    ''' trimmed r that is left is the plot area used for the background, gridlines, labels and bars.
    ''' </summary>
    Private Sub m_RefreshGraphGantt(ByVal r As Rectangle)


        Dim lngBarWidth As Double

        Dim lngYAxisTitleWidth As Integer
        Dim lngYTitlePaintSize As Integer
        Dim lngXAxisTitlePaintSize As Integer
        Dim lngXAxisSize As Integer
        Dim cntYAxisRect As Rectangle

        Dim lngLegendCount As Integer = m_arrItemsLegend.Length
        Dim i As Integer
        Dim lngXValue As Integer
        Dim dblXGrid As Double
        Dim dblCellWidth As Double

        ' A new caption renderer is made on every refresh, bound to the current drawing surface
        ' and to the min/max range of values to show. It is used only by the Render call at the
        ' end of this method.
        m_vcc = New ValueCaptionRenderer(Me._g, True, m_dblShowValuesMin, m_dblShowValuesMax)

        If m_YAxisTitle <> "" Then
            lngYTitlePaintSize = _g.MeasureString(m_YAxisTitle, m_YAxisTitleFont).Height
            'Calculamos el área que ocuparía el título del eje Y
            If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
                ' On the left, cntYAxisRect keeps the whole area, and only its Left is used later
                ' as the x of the rotated title. Example: a title 20 px high moves r 30 px to the
                ' right (20 plus a 10 px gap) and removes 30 px from its width.
                cntYAxisRect = New Rectangle(r.Left, r.Top, r.Width, r.Height)
                'Calculamos el área real disponible
                r = New Rectangle(r.Left + lngYTitlePaintSize + 10, r.Top, r.Width - lngYTitlePaintSize - 10, r.Height)
            Else
                ' On the right, the title strip is the last lngYTitlePaintSize pixels. r keeps its
                ' Left and loses that height plus a 10 px gap from its width.
                cntYAxisRect = New Rectangle(r.Right - lngYTitlePaintSize, r.Top, lngYTitlePaintSize, r.Height)
                'Calculamos el área real disponible
                r = New Rectangle(r.Left, r.Top, r.Width - lngYTitlePaintSize - 10, r.Height)

            End If
        End If


        ' The widest item label sets the left gutter. Both branches below shift r by the left
        ' width and remove the left and right widths; they differ only in which width sizes the
        ' label boxes. Example: left 80, right 0, width 470 gives a plot 390 px wide that starts
        ' 80 px further right.
        Dim intYAxisWidth As Integer = m_intDataTableItemsMaxWidth()
        m_YAxisLeftWidth = intYAxisWidth

        If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT And lngLegendCount > 0 Then
            m_YAxisCurrentWidth = m_YAxisLeftWidth
            r = New Rectangle(r.Left + m_YAxisLeftWidth, r.Top, r.Width - m_YAxisLeftWidth - m_YAxisRightWidth, r.Height)
        Else
            m_YAxisCurrentWidth = m_YAxisRightWidth
            r = New Rectangle(r.Left + m_YAxisLeftWidth, r.Top, r.Width - m_YAxisLeftWidth - m_YAxisRightWidth, r.Height)
        End If


        If m_XAxisTitle <> "" Then
            Dim cntXTitle As RectangleF
            Dim sf = New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Near
            lngXAxisTitlePaintSize = _g.MeasureString(m_XAxisTitle, m_XAxisTitleFont).Height
            ' In composite mode the title is not drawn, but its height is still removed from r
            ' below. This keeps the plot area the same size as when the title is drawn.
            If Not m_blnCompositeMode Then
                cntXTitle = New RectangleF(r.Left, r.Bottom - lngXAxisTitlePaintSize - 10, r.Width, lngXAxisTitlePaintSize)

                _g.DrawString(m_XAxisTitle, m_XAxisTitleFont, New SolidBrush(m_XAxisColor), cntXTitle, sf)
            End If
            ' Removes the title height plus 20 px from the bottom, leaving room for the title and
            ' a gap.
            r = New Rectangle(r.Left, r.Top, r.Width, r.Height - lngXAxisTitlePaintSize - 20)
        End If


        Dim lngXAxisLabelSize As Integer = 0
        ' UBound greater than 0 needs at least two items, so with a single item no label space is
        ' reserved. The height of the first item gives the base text height.
        If m_blnXAxis And UBound(m_arrItemsLegend) > 0 Then
            Dim lngPaintSize As Long
            lngXAxisSize = _g.MeasureString(m_arrItemsLegend(0), m_XAxisValuesFont).Height
            lngXAxisLabelSize = lngXAxisSize
            If m_blnXAxisLabelsRotated90 Then
                ' A label turned 90 degrees runs vertically, so the space it needs is the width of
                ' the formatted maximum date, when that is larger than the text height.
                lngPaintSize = _g.MeasureString(m_XAxisMaxDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width
                If lngPaintSize > lngXAxisSize Then
                    lngXAxisLabelSize = lngPaintSize
                End If
            ElseIf m_blnXAxisLabelsRotated Then
                'El tamaño suele ser \/2 de calcular la ecuacion
                lngPaintSize = _g.MeasureString(m_XAxisMaxDateTime.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width / 1.4142135623731
                ' Text at 45 degrees takes about its width divided by the square root of two in
                ' height. Example: a label 141 px wide needs about 100 px.
                If lngPaintSize > lngXAxisSize Then
                    lngXAxisLabelSize = lngPaintSize
                End If
            End If
            ' The label band is capped at m_intXAxisHeight, then r loses the band plus 20 px.
            ' Example: 100 px of labels with a cap of 60 takes 80 px off the height.
            lngXAxisLabelSize = Min(m_intXAxisHeight, lngXAxisLabelSize)
            r = New Rectangle(r.Left, r.Top, r.Width, r.Height - lngXAxisLabelSize - 20)
        End If

        If m_YAxisTitle <> "" Then
            'Si lleva Titulo en Y
            Dim sf As New StringFormat
            sf.FormatFlags = StringFormatFlags.DirectionVertical
            ' The title width plus 10 becomes the length of the vertical title box. The box is
            ' centred on r vertically: top = r.Top + r.Height/2 - width/2.
            lngYAxisTitleWidth = CInt(_g.MeasureString(m_YAxisTitle, m_YAxisTitleFont).Width + 10)
            Dim titleXRect As New RectangleF(cntYAxisRect.Left, _
                                                        r.Top + (r.Height / 2) - (lngYAxisTitleWidth / 2), _
                                                        lngYAxisTitleWidth, _
                                                        lngYTitlePaintSize)
            ' These steps move the origin to the box, turn it 180 degrees and shift it back by the
            ' box height and width. The box is then rebuilt at the origin with its sides swapped.
            ' Together with DirectionVertical, this makes the title read from bottom to top.
            ' ResetTransform afterwards keeps later drawing unrotated.
            _g.TranslateTransform(titleXRect.Left, titleXRect.Top)
            _g.RotateTransform(180)
            _g.TranslateTransform(-titleXRect.Height, -titleXRect.Width)
            titleXRect = New RectangleF(0, 0, titleXRect.Height, titleXRect.Width)

            _g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), titleXRect, sf)
            _g.ResetTransform()
        End If

        'Para el eje Y
        If lngLegendCount > 0 Then
            Dim sf = New StringFormat
            Dim gridPen = New Pen(m_YAxisColor)
            gridPen.DashStyle = Drawing2D.DashStyle.Dot

            ' Here lngBarWidth is the width of one X cell of the checkerboard, r.Width /
            ' m_lngNumX. It is overwritten further down with the gridline spacing.
            lngBarWidth = r.Width / m_lngNumX

            ' The gradient styles fill r in one pass, and the inverted style swaps the two
            ' colours. Any other non-transparent style draws one band per legend item, or a
            ' checkerboard of item rows by X cells.
            If m_WallsBackStyle <> STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT Then
                'Si se visualizan las baldosas de fondo
                If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT Then
                    _g.FillRectangle(New LinearGradientBrush(r, m_WallsBackColorPrincipal, m_WallsBackColorSecondary, LinearGradientMode.Vertical), r)
                ElseIf m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT_INVERTED Then
                    _g.FillRectangle(New LinearGradientBrush(r, m_WallsBackColorSecondary, m_WallsBackColorPrincipal, LinearGradientMode.Vertical), r)
                Else
                    'Debe variar entre primario y secundario
                    'Bajo cada punto, dibujamos cada barra
                    For lngYValue = 0 To lngLegendCount - 1
                        Dim itemBackColor As Color

                        ' Rows are counted from the bottom: row lngYValue spans from y2 up by one
                        ' row height. Example: height 300 with 3 items puts row 1 between
                        ' r.Bottom-200 and r.Bottom-100.
                        Dim y2 As Double = r.Bottom - lngYValue * r.Height / lngLegendCount

                        If lngYValue < lngLegendCount Then
                            ' Even rows start with the principal colour and odd rows with the
                            ' secondary one, so the bands alternate.
                            If lngYValue Mod 2 = 0 Then
                                'Par
                                itemBackColor = m_WallsBackColorPrincipal
                            Else
                                'Impar
                                itemBackColor = m_WallsBackColorSecondary
                            End If

                            If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS Then
                                Dim itemRect As Rectangle = Rectangle.FromLTRB(r.Left, r.Bottom - (lngYValue + 1) * r.Height / lngLegendCount, _
                                                                                 r.Right, y2)
                                _g.FillRectangle(New SolidBrush(itemBackColor), itemRect)
                            Else
                                ' After each cell the colour is chosen from the parity of column
                                ' plus row. Row 0 runs principal, secondary, principal, and so on.
                                ' Row 1 starts secondary, then flips to principal and back, so
                                ' neighbouring rows are offset and form a checkerboard.
                                For lngXValue = 0 To m_lngNumX - 1

                                    Dim x As Double = r.Left + lngXValue * lngBarWidth
                                    Dim itemRect As Rectangle = Rectangle.FromLTRB(x, r.Bottom - (lngYValue + 1) * r.Height / lngLegendCount, _
                                                                                   r.Left + (lngXValue + 1) * lngBarWidth, y2)

                                    Using cellBrush As New SolidBrush(itemBackColor)
                                        _g.FillRectangle(cellBrush, itemRect)
                                    End Using

                                    If (lngXValue + lngYValue) Mod 2 = 0 Then
                                        itemBackColor = m_WallsBackColorSecondary
                                    Else
                                        itemBackColor = m_WallsBackColorPrincipal
                                    End If


                                Next
                            End If


                        End If
                    Next
                End If
            End If

            ' Far alignment right-aligns the labels against a left axis, and Near aligns them
            ' against a right axis. NoWrap keeps each label on one line.
            If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
                sf.Alignment = StringAlignment.Far
            Else
                sf.Alignment = StringAlignment.Near
            End If
            sf.FormatFlags = StringFormatFlags.NoWrap

            ' The loop runs lngLegendCount+1 times, once per row boundary. The top (0) and bottom
            ' (count) lines are drawn even when dividers are hidden. Only the first lngLegendCount
            ' indices get a label.
            For lngYValue = 0 To lngLegendCount
                Dim y As Double = r.Top + lngYValue * r.Height / lngLegendCount
                Dim linRect As RectangleF

                If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT Then
                    If m_blnShowDividersY = True Or lngYValue = 0 Or lngYValue = lngLegendCount Then

                        ' The line starts one tick length outside r, so it also serves as the tick
                        ' mark.
                        _g.DrawLine(gridPen, r.Left - m_YAxisTickLength, y, r.Right, y)

                    End If
                    ' The label box is 20 px high, centred on the boundary, and ends one tick
                    ' length before the axis.
                    linRect = New RectangleF( _
                                    r.Left - m_YAxisCurrentWidth - m_YAxisTickLength, _
                                    y - 10, _
                                    m_YAxisCurrentWidth, 20)

                Else
                    If m_blnShowDividersY = True Or lngYValue = 0 Or lngYValue = lngLegendCount Then
                        _g.DrawLine(gridPen, r.Left, y, r.Right + m_YAxisTickLength, y)
                    End If

                    linRect = New RectangleF( _
                                    r.Right + 5, _
                    y - 10, _
                    m_YAxisCurrentWidth - 10, 20)

                End If

                If lngYValue < lngLegendCount Then
                    ' Moving down half a row places the label in the middle of the row below the
                    ' line. Labels count rows from the top, while the background above counts rows
                    ' from the bottom.
                    linRect.Offset(0, r.Height / (2 * lngLegendCount))
                    If m_blnYAxisLabelsRotated = True Then
                        ' For rotated labels, the origin moves to the box corner plus 35 px down
                        ' and turns -45 degrees. The box is rebuilt at the origin, and
                        ' ResetTransform below undoes this for each label.
                        _g.TranslateTransform(linRect.Left, linRect.Top + 35)
                        _g.RotateTransform(-45)
                        linRect = New RectangleF(0, 0, linRect.Width, linRect.Height)
                    End If
                    _g.DrawString(m_arrItemsLegend(lngYValue), _
                                     m_YAxisValuesFont, _
                                     New SolidBrush(m_YAxisColor), _
                                     linRect, sf)
                    _g.ResetTransform()
                End If
            Next
        End If


        Dim xAxisPen = New Pen(m_XAxisColor)
        Dim intXGridAxis As Integer

        ' With no divider count set, 10 intervals are used. Example: width 400 with 10 intervals
        ' gives a spacing of 40, and the interior lines fall at 40, 80, up to 360.
        If m_lngNumDividersX <> 0 Then
            intXGridAxis = CInt(m_lngNumDividersX)
            dblXGrid = m_lngNumX / m_lngNumDividersX
        Else
            intXGridAxis = 10
            dblXGrid = 1
        End If

        lngBarWidth = r.Width / intXGridAxis
        ' Draws short 4 px stubs under the bottom edge at each interior division.
        For i = 1 To intXGridAxis - 1
            Dim linHorizontal As Double = r.Left + i * lngBarWidth
            _g.DrawLine(xAxisPen, linHorizontal, r.Bottom, linHorizontal, r.Bottom + 4)
        Next

        If m_blnShowDividersX Then
            xAxisPen.DashStyle = DashStyle.Dot
            ' Dotted full-height gridlines are drawn only when enabled. The same pen is set back
            ' to solid for the tick marks.
            For i = 1 To intXGridAxis - 1
                Dim linHorizontal As Double = r.Left + i * lngBarWidth
                _g.DrawLine(xAxisPen, linHorizontal, r.Top, linHorizontal, r.Bottom)
            Next
        End If

        If m_XAxisTickLength > 0 Then
            'Tick Marks
            xAxisPen.DashStyle = DashStyle.Solid
            For i = 1 To intXGridAxis - 1
                Dim linHorizontal As Double = r.Left + i * lngBarWidth
                _g.DrawLine(xAxisPen, linHorizontal, r.Bottom + 1, linHorizontal, r.Bottom + m_XAxisTickLength)
            Next
        End If

        Dim sfX As StringFormat
        If m_blnXAxis Then
            sfX = New StringFormat
            sfX.FormatFlags = StringFormatFlags.NoClip
            sfX.Alignment = StringAlignment.Far


            ' Label i is placed at dMin + i * dRange / intXGridAxis. This gives intXGridAxis+1
            ' evenly spaced labels that include both the minimum and the maximum. Example: a
            ' ten-day range with 10 intervals puts labels one day apart.
            Dim dMin As Long = m_XAxisMinDateTime.Ticks
            Dim dRange As Long = m_XAxisMaxDateTime.Ticks - dMin
            i = 0
            If m_blnXAxisLabelsRotated90 Then

                For i = 0 To intXGridAxis
                    ' The date is formatted with the X format and converted back to a Date. The
                    ' text drawn comes from CStr of that Date, not straight from the format
                    ' string.
                    Dim dtValor As New DateTime(CLng(dMin + i * dRange / intXGridAxis))
                    Dim lblXValue As Date = CType(dtValor.ToString(XAxisNumericFormat), Date)
                    Dim sz As SizeF = _g.MeasureString(CStr(lblXValue), m_XAxisValuesFont)
                    Dim intW As Integer = CInt(sz.Width + 10)
                    Dim intH As Integer = CInt(sz.Height)
                    ' The label width is capped at the X-axis band height, the same cap used when
                    ' reserving space.
                    intW = Min(m_intXAxisHeight, intW)
                    Dim linRectLabel As New RectangleF(r.Left + i * lngBarWidth + dblCellWidth / 2, r.Bottom + 10, intW, intH)
                    ' The rotation is applied first. The appended translation then moves the
                    ' turned label to the gridline, shifted by half the text height and down by
                    ' its width.
                    _g.RotateTransform(270)
                    _g.TranslateTransform(linRectLabel.Left - intH / 2, linRectLabel.Top + intW, MatrixOrder.Append)
                    linRectLabel = New RectangleF(0, 0, linRectLabel.Width, linRectLabel.Height)
                    _g.DrawString(CStr(lblXValue), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), linRectLabel, sfX)
                    _g.ResetTransform()

                Next
            ElseIf m_blnXAxisLabelsRotated Then
                For i = 0 To intXGridAxis
                    Dim dtValor As New DateTime(CLng(dMin + i * dRange / intXGridAxis))
                    Dim lblXValue As Date = CType(dtValor.ToString(XAxisNumericFormat), Date)
                    Dim sz As SizeF = _g.MeasureString(CStr(lblXValue), m_XAxisValuesFont)
                    Dim intW As Integer = CInt(sz.Width + 10)
                    Dim intH As Integer = CInt(sz.Height + 100)
                    ' The box is moved left and down by the width over the square root of two, to
                    ' offset the -45 degree turn applied next. Its height is padded by 100 px.
                    Dim linRectLabel As New RectangleF(r.Left + i * lngBarWidth + dblCellWidth / 2 - intW / 1.4142, r.Bottom + 10 + intW / 1.4142, intW, intH)
                    _g.RotateTransform(-45)
                    _g.TranslateTransform(linRectLabel.Left, linRectLabel.Top, MatrixOrder.Append)
                    linRectLabel = New RectangleF(0, 0, linRectLabel.Width, linRectLabel.Height)
                    _g.DrawString(CStr(lblXValue), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), linRectLabel, sfX)
                    _g.ResetTransform()

                Next
            Else
                ' Unrotated labels are centred in a box at least as wide as the text. The 250 px
                ' height leaves room under the axis.
                sfX.Alignment = StringAlignment.Center

                i = 0
                For i = 0 To intXGridAxis Step 1
                    Dim dtValor As New DateTime(CLng(dMin + i * dRange / intXGridAxis))
                    Dim lblXValue As Date = CType(dtValor.ToString(m_XAxisNumericFormat), Date)
                    Dim intW As Double = Max(dblCellWidth, _g.MeasureString(CStr(lblXValue), m_XAxisValuesFont).Width)
                    Dim linRectLabel As New RectangleF(r.Left + i * lngBarWidth + dblCellWidth / 2 - intW / 2, r.Bottom + 10, intW, 250)

                    _g.DrawString(CStr(lblXValue), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), linRectLabel, sfX)
                Next
            End If
        End If

        'Chart rectangle is also inside rectangle
        m_rectChart = r

        ' The background image, side axis lines and bars are drawn only when series data exists.
        If m_arrSeries IsNot Nothing Then

            If Me.m_GridBackgroundImage IsNot Nothing Then
                'si tenemos imagen de fondo
                If m_GridBackgroundImageTransparency > 0 Then
                    ' The identity colour matrix, except that alpha is scaled by the value divided
                    ' by 100. Example: a value of 40 draws the image at 40% of its alpha.
                    Dim ptsArray(4)() As Single
                    ptsArray(0) = New Single() {1, 0, 0, 0, 0}
                    ptsArray(1) = New Single() {0, 1, 0, 0, 0}
                    ptsArray(2) = New Single() {0, 0, 1, 0, 0}
                    ptsArray(3) = New Single() {0, 0, 0, CSng(m_GridBackgroundImageTransparency / 100), 0}
                    ptsArray(4) = New Single() {0, 0, 0, 0, 1}

                    Dim clrMatrix As New ColorMatrix(ptsArray)
                    Dim imgAtt As New ImageAttributes()
                    imgAtt.SetColorMatrix(clrMatrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)
                    ' The whole image is stretched into the plot rectangle r through the colour
                    ' matrix.
                    _g.g.DrawImage(Me.m_GridBackgroundImage, _
                                    r, 0, 0, _
                                    Me.m_GridBackgroundImage.Width, _
                                    Me.m_GridBackgroundImage.Height, _
                                    System.Drawing.GraphicsUnit.Pixel, imgAtt)
                Else
                    _g.g.DrawImage(Me.m_GridBackgroundImage, r)
                End If
            End If

            Dim yAxisPen = New Pen(m_YAxisColor)
            _g.DrawLine(yAxisPen, r.Left, r.Top, r.Left, r.Bottom)
            _g.DrawLine(yAxisPen, r.Right, r.Top, r.Right, r.Bottom)

            ' The bars are drawn into the same rectangle just stored in m_rectChart.
            m_DrawGanttGraph(r)
        End If


        If m_blnShowValues Then
            Dim lngVC As STYLECAPTIONLOCATION = m_ValuesLocationStyle

            If m_lngStyle = STYLE2D3D.STYLE2D_PIE And lngVC = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                lngVC = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
            End If

            ' The first argument is True for every style except line, point and spline, in both 2D
            ' and 3D.
            m_vcc.Render(Not (
                            m_lngStyle = STYLE2D3D.STYLE2D_LINE Or
                            m_lngStyle = STYLE2D3D.STYLE2D_POINT Or
                            m_lngStyle = STYLE2D3D.STYLE2D_SPLINE Or
                            m_lngStyle = STYLE2D3D.STYLE3D_LINE Or
                            m_lngStyle = STYLE2D3D.STYLE3D_SPLINE), r,
                                        m_ItemsSelected, Me)
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Comprueba que se han dado valores a todas las variables necesarias.  
    '''
    ''' Por ejemplo, cuando generamos un gráfico y se llama a la rutina de generación de gráfico, se pueden generar errores arbitrarios debido 
    ''' a que no se han dado valores a variables esenciales, como por ejemplo los colores, tamaños de líneas y estilos.
    '''
    ''' Esta rutina provee de valores válidos a las variables necesarias en caso de haber reconocido ciertos errores, y asignar por ejemplo 
    ''' valores por defecto con el fin de evitar errores arbitrarios.
    '''
    ''' </summary>
    <Description("Verifica que se han proporcionado todos los valores adecuados")> _
    Public Sub ValidateParameters()

        ' Sizes come from the data: lngNumY is the number of series and lngNumX is the count of
        ' the first series. Each array below only grows when it is shorter than needed. Existing
        ' entries are kept and nothing is shrunk. Exceptions are caught and discarded, so an array
        ' that fails partway stays as far as it got.
        Try
            Dim lngNumColors As Integer    'Number of series
            Dim lngNumX As Integer
            Dim lngNumY As Integer

            If Not IsArray(m_arrSeries) Then
                lngNumY = 0
                lngNumX = 0
            Else
                lngNumY = m_arrSeries.Length
                ' Only the first series sets the item count. Example: 3 series where the first has
                ' 12 points gives lngNumY 3 and lngNumX 12.
                lngNumX = m_arrSeries(0).Count
            End If

            'Getting the number of series depending of the exhibition style
            If m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or _
            m_lngStyle = STYLE2D3D.STYLE2D_PIE Or _
            m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT Or _
            m_lngStyle = STYLE2D3D.STYLE3D_PIE Then
                ' Pie and doughnut styles colour each item, so the example above needs 12 colours;
                ' other styles need 3, one per series.
                lngNumColors = lngNumX
            Else
                lngNumColors = lngNumY
            End If

            'Getting the number of items in the series
            Dim lngCurrentSize As Integer
            If Not IsArray(m_arrItemsLegend) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrItemsLegend.Length
            End If
            If lngCurrentSize < lngNumX Then
                ' ReDim takes an upper bound, so the array ends with exactly lngNumX slots and
                ' the loop fills every missing one; an extra empty slot would stay Nothing when a
                ' later call pads the array further.
                ReDim Preserve m_arrItemsLegend(lngNumX - 1)
                ' Filling starts at the old length, so preserved entries stay as they are.
                ' Example: 3 names and 5 items adds "Item 3" and "Item 4".
                Do While lngCurrentSize < lngNumX
                    m_arrItemsLegend(lngCurrentSize) = "Item " & lngCurrentSize
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

            'Getting the number of items in the series
            If Not IsArray(m_arrItemsHighlight) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrItemsHighlight.Length
            End If
            If lngCurrentSize < lngNumX Then
                ' Missing highlight entries are padded with empty strings.
                ReDim Preserve m_arrItemsHighlight(lngNumX - 1)
                Do While lngCurrentSize < lngNumX
                    m_arrItemsHighlight(lngCurrentSize) = ""
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If


            'Getting the number of colors in the series
            If Not IsArray(m_arrSeriesColor) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesColor.Length
            End If
            If lngCurrentSize < lngNumColors Then
                ReDim Preserve m_arrSeriesColor(lngNumColors - 1)
                Do While lngCurrentSize < lngNumColors
                    ' New series colours are fully opaque, with random RGB values from Rnd.
                    m_arrSeriesColor(lngCurrentSize) = Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255)
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

            'Getting the number of colors in the series
            If Not IsArray(m_arrSeriesFillStyle) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesFillStyle.Length
            End If
            If lngCurrentSize < lngNumColors Then
                ReDim Preserve m_arrSeriesFillStyle(lngNumColors - 1)
                Do While lngCurrentSize < lngNumColors
                    ' New fill brushes use alpha 0, so they are fully transparent.
                    m_arrSeriesFillStyle(lngCurrentSize) = New SolidBrush(Color.FromArgb(0, Rnd() * 255, Rnd() * 255, Rnd() * 255))
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

            'Getting the number of colors in the series
            If Not IsArray(m_arrSeriesLineStyle) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesLineStyle.Length
            End If
            If lngCurrentSize < lngNumColors Then
                ReDim Preserve m_arrSeriesLineStyle(lngNumColors - 1)
                Dim objPen As Pen
                Do While lngCurrentSize < lngNumColors
                    ' New line pens are 3 px wide in a random opaque colour. Int(Rnd() * 4) yields
                    ' 0 to 3, which picks the dash style.
                    objPen = New Pen(Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255), 3)
                    Select Case Int(Rnd() * 4)
                        Case 0
                            objPen.DashStyle = Drawing2D.DashStyle.Dash
                        Case 1
                            objPen.DashStyle = Drawing2D.DashStyle.Dot
                        Case 2
                            objPen.DashStyle = Drawing2D.DashStyle.DashDotDot
                        Case 3
                            objPen.DashStyle = Drawing2D.DashStyle.DashDot
                        Case 4
                            objPen.DashStyle = Drawing2D.DashStyle.Dash
                    End Select
                    m_arrSeriesLineStyle(lngCurrentSize) = objPen
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

            'Getting the number of border pens in the series
            If Not IsArray(m_arrSeriesBorderStyle) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesBorderStyle.Length
            End If
            If lngCurrentSize < lngNumColors Then
                ReDim Preserve m_arrSeriesBorderStyle(lngNumColors - 1)
                Do While lngCurrentSize < lngNumColors
                    ' New border pens are black at alpha 64.
                    m_arrSeriesBorderStyle(lngCurrentSize) = New Pen(Color.FromArgb(64, 0, 0, 0))
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

            'Getting the number of legends in the series
            If Not IsArray(m_arrSeriesLegend) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesLegend.Length
            End If
            If lngCurrentSize < lngNumY Then
                ' Legend names and pictures are sized by series count (lngNumY) whatever the
                ' style.
                ReDim Preserve m_arrSeriesLegend(lngNumY - 1)
                Do While lngCurrentSize < lngNumY
                    m_arrSeriesLegend(lngCurrentSize) = "Legend " & lngCurrentSize
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

            'Getting the number of pictures in the series
            If Not IsArray(m_arrSeriesPictures) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesPictures.Length
            End If
            If lngCurrentSize < lngNumY Then
                ReDim Preserve m_arrSeriesPictures(lngNumY - 1)
                Do While lngCurrentSize < lngNumY
                    ' Missing pictures are filled with a new empty 10x10 bitmap.
                    m_arrSeriesPictures(lngCurrentSize) = New Bitmap(10, 10)
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

        Catch expErr As Exception

        End Try
    End Sub

#Region "Composite"

    ''' <summary>
    ''' Gestiona todo el dibujado de cada una de las gráficas y
    ''' compone el bitmap final
    ''' </summary>
    <Description("Gestiona todo el dibujado de cada una de las gráficas y compone el bitmap final")> _
    Private Sub m_RefreshComposite()
        'Recorremos todos los graficos
        Dim YAxisWidth As Integer, intLeftWidth As Integer, intRightWidth As Integer
        ' Entries from index 2 onward are checked. Index 1 is left out here and in the child
        ' rendering below, but is included in the width scan.
        For i = 2 To m_Charts.Count
            m_Charts(i).ValidateParameters()
        Next

        ' The shared-gutter step runs only when m_lngStyle is below 100.
        If m_lngStyle < 100 Then
            For i = 1 To m_Charts.Count
                ' The largest left and right gutters over all charts are stored on this chart. The
                ' main layout then reserves the widest space, and every chart gets the same plot
                ' width. Example: left widths 60 and 80 give 80.
                YAxisWidth = CInt(m_Charts(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT))
                intLeftWidth = Max(YAxisWidth, intLeftWidth)

                YAxisWidth = CInt(m_Charts(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_RIGHT))
                intRightWidth = Max(YAxisWidth, intRightWidth)
            Next
            m_YAxisLeftWidth = intLeftWidth
            m_YAxisRightWidth = intRightWidth
        End If


        ' Forced rendering ignores AutoRefresh and sets m_rectChart, which the loop below copies.
        ' For that reason this call must come first.
        m_RefreshGraph(True)

        Dim c As Super2d3dGraph
        For i = 2 To m_Charts.Count
            c = DirectCast(m_Charts(i), Super2d3dGraph)
            ' Each child is put in composite mode with this chart's inner rectangle, zoom, 3D
            ' ranges, angles and margins, so that it overlays the same plot area. Its legend is
            ' turned off, and it then draws onto this chart's Image.
            c.AutoRefresh = False
            c.CompositeMode = True
            c.ChartInnerRectangle = m_rectChart
            c.m_ZoomEnabled = Me.m_ZoomEnabled
            c.m_ZoomFactor = Me.m_ZoomFactor
            c.m_ZoomOffsetX = Me.m_ZoomOffsetX
            c.m_ZoomOffsetY = Me.m_ZoomOffsetY
            c.m_ZoomOffsetZ = Me.m_ZoomOffsetZ
            c.m_XYZ_minX = Me.m_XYZ_minX
            c.m_XYZ_maxX = Me.m_XYZ_maxX
            c.m_XYZ_minY = Me.m_XYZ_minY
            c.m_XYZ_maxY = Me.m_XYZ_maxY
            c.XAxisAngle = Me.m_XYZ_XAngle
            c.YAxisAngle = Me.m_XYZ_YAngle
            c.ZAxisAngle = Me.m_XYZ_ZAngle
            c.MarginLeft = Me.m_intMarginLeft
            c.MarginRight = Me.m_intMarginRight
            c.MarginTop = Me.m_intMarginTop
            c.MarginBottom = Me.m_intMarginBottom
            c.m_blnLegend = False
            m_Charts(i).RefreshChart(Me.Image)
        Next

        ' Requests a repaint so the composed bitmap is shown.
        Me.Invalidate()
    End Sub
#End Region

    ''' <summary>
    ''' The caller's bitmap becomes the surface and is drawn on directly. m_surfaceOwn is not
    ''' updated, so a later size change replaces this bitmap without disposing it.
    ''' </summary>
    Public Sub RefreshChart(ByVal canvas As Bitmap)
        m_surface = canvas
        m_RefreshGraph(canvas)
    End Sub

    ''' <summary>
    ''' Refresco del gráfico; esta función llama a las demás
    ''' </summary>
    <Description("Refresco del gráfico; esta función llama a las demás")> _
    Private Sub m_RefreshGraph(Optional ByVal blnForce As Boolean = False)
        ' Returns at once unless auto-refresh is on or the caller forces the refresh.
        If Not (m_blnAutoRefresh Or blnForce) Then
            Exit Sub
        End If

        Try
            ' Each side is at least the margins plus 60 px. Example: a control 50 px wide with
            ' margins of 20 and 20 is sized as 100.
            Dim intW As Integer = Max(Me.Width, m_intMarginLeft + m_intMarginRight + 60)
            Dim intH As Integer = Max(Me.Height, m_intMarginTop + m_intMarginBottom + 60)
            ' Pixel size scales by resolution/72. Example: 300 px of width at resolution 96 gives
            ' a bitmap 400 px wide.
            Dim intImageW As Integer = CInt(intW * m_lngResolution / 72)
            Dim intImageH As Integer = CInt(intH * m_lngResolution / 72)
            If m_surface Is Nothing OrElse _
                m_surface.Width <> intImageW OrElse _
                m_surface.Height <> intImageH Then

                ' Only a bitmap this control made is disposed: RefreshChart(canvas) and Image hand it
                ' bitmaps that others own.
                If m_surface IsNot Nothing AndAlso m_surface Is m_surfaceOwn Then
                    m_surface.Dispose()
                End If
                ' A premultiplied 32-bit ARGB surface is created. SetResolution makes its DPI
                ' match m_lngResolution.
                m_surface = New Bitmap(intImageW, intImageH, PixelFormat.Format32bppPArgb)
                m_surfaceOwn = m_surface
                m_surface.SetResolution(m_lngResolution, m_lngResolution)

            End If

            ' The drawing itself is done by the Bitmap overload. Only ApplicationException is
            ' caught here, and any other exception goes to the caller.
            m_RefreshGraph(m_surface)
        Catch ex As ApplicationException
            'No debería saltar
        End Try

    End Sub

End Class
