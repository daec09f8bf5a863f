Option Strict Off
Option Explicit On 

Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class Super2D3dGraph
    Inherits UserControl

    'Variables for setting the graph charts behaviour

    'Margins for the graph


    'Getting the rectangle that defines where to draw the chart


    ''' <summary>
    ''' Fills m_arrCalculation with one value per X point for the chosen calculation style. Any
    ''' other style leaves it sized but all zero.
    ''' </summary>
    Private Sub m_DoCalcAdditional()

        Dim i As Integer
        Dim j As Integer

        'Return if there were no items in the series variable
        If Not IsArray(m_arrSeries) Then Return

        Dim lngNumX As Integer       'Number of X points
        Dim lngNumY As Integer       'Number of Y points

        'Getting the bounds of the arrays
        lngNumX = m_arrSeries(0).Count
        lngNumY = m_arrSeries.Length
        ' The X count comes from the first series, so every other series must have at least as
        ' many items.
        ReDim m_arrCalculation(lngNumX - 1)

        'Variables to do the arithmetical aproximations
        Dim arrSumY(lngNumX - 1) As Double
        Dim dblSumY As Double
        Dim dblSumX As Double
        Dim dblSumXX As Double

        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_TOP_LINE, CALCULATION.CALCULATION_TOP_SPLINE
                'Getting the sum for X
                For i = 1 To lngNumX
                    dblSumY = 0
                    ' Only the first series is checked here. When its item is an array, every
                    ' series' item at this X must be an array too, and its last element is the
                    ' value used.
                    If IsArray(m_arrSeries(0)(i - 1)) Then
                        For j = 1 To lngNumY
                            ' Keeps the value with the largest magnitude, sign included, so -5
                            ' beats 3 and -5 is stored.
                            If j = 1 Or Math.Abs(dblSumY) < (Math.Abs(m_arrSeries(j - 1)(i - 1)(UBound(m_arrSeries(j - 1)(i - 1))))) Then
                                dblSumY = CDbl(m_arrSeries(j - 1)(i - 1)(UBound(m_arrSeries(j - 1)(i - 1))))
                            End If
                        Next j
                    Else
                        For j = 1 To lngNumY
                            If j = 1 Or Math.Abs(dblSumY) < (Math.Abs(m_arrSeries(j - 1)(i - 1))) Then
                                dblSumY = CDbl(m_arrSeries(j - 1)(i - 1))
                            End If
                        Next j
                    End If
                    arrSumY(i - 1) = dblSumY
                Next i

                'Getting the values to plot
                For i = 1 To lngNumX
                    m_arrCalculation(i - 1) = arrSumY(i - 1)

                Next i

            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_AVERAGE_SPLINE
                'Getting the sum for X
                For i = 1 To lngNumX
                    dblSumX = 0
                    If IsArray(m_arrSeries(0)(i - 1)) Then
                        For j = 1 To lngNumY
                            dblSumX += m_arrSeries(j - 1)(i - 1)(UBound(m_arrSeries(j - 1)(i - 1)))
                        Next j
                    Else
                        For j = 1 To lngNumY
                            dblSumX += m_arrSeries(j - 1)(i - 1)
                        Next j
                    End If
                    ' Mean across all series at this X.
                    arrSumY(i - 1) = dblSumX / lngNumY
                Next i

                'Getting the values to plot
                m_arrCalculation(0) = arrSumY(0)
                m_arrCalculation(lngNumX - 1) = arrSumY(lngNumX - 1)
                ' Three-point moving average over the per-X means. The two ends keep their raw
                ' mean. Means 2, 4 and 9 give a middle point of 5.
                For i = 2 To lngNumX - 1
                    m_arrCalculation(i - 1) = _
                    (arrSumY(i - 2) + arrSumY(i - 1) + arrSumY(i)) / 3
                Next i

            Case CALCULATION.CALCULATION_PARETO
                dblSumXX = 0
                'Getting the sum for X
                For i = 1 To lngNumX
                    dblSumX = 0
                    If IsArray(m_arrSeries(0)(i - 1)) Then
                        For j = 1 To lngNumY
                            dblSumX += m_arrSeries(j - 1)(i - 1)(UBound(m_arrSeries(j - 1)(i - 1)))
                        Next j
                    Else
                        For j = 1 To lngNumY
                            dblSumX += m_arrSeries(j - 1)(i - 1)
                        Next j
                    End If
                    ' Per-X mean across series, which dblSumXX then adds to a running total.
                    dblSumX = dblSumX / lngNumY
                    dblSumXX = dblSumXX + dblSumX
                    arrSumY(i - 1) = dblSumXX
                Next i

                'Getting the values to plot
                For i = 1 To lngNumX
                    ' Scales the running share into MinY..MinY+RangeY, so the last point always
                    ' sits at the top. Means 2, 3 and 5 give totals 2, 5 and 10, and with MinY 0
                    ' and RangeY 100 they give points 20, 50 and 100. A total of zero gives NaN or
                    ' infinite points, since Double division does not throw.
                    m_arrCalculation(i - 1) = _
                    m_dblSeriesMinY + m_dblSeriesRangeY * arrSumY(i - 1) / dblSumXX
                Next i

        End Select

    End Sub

    ''' <summary>
    ''' Genera un nuevo gráfico
    ''' </summary>
    Public Sub RefreshChart()

        m_blnCompositing = False
        ' True bypasses the AutoRefresh check, so an explicit call always redraws.
        Call m_RefreshGraph(True)

    End Sub
    ''' <summary>
    ''' Dibujado del fondo
    ''' </summary>
    Private Sub m_DrawBackground()

        ' Width - 1 and Height - 1 keep the right and bottom edges inside the control.
        Dim RectBackground As New Rectangle(0, 0, Width - 1, Height - 1)
        Dim brshBack As Brush
        Dim BackColor1 As Color, BackColor2 As Color

        Select Case m_BackStyle
            Case STYLEBACKGROUND.STYLEBACKGROUND_SOLID
                ' Clearing to white first makes a translucent m_BackColor blend over white rather
                ' than over earlier content.
                _g.Clear(Color.White)
                brshBack = New SolidBrush(m_BackColor)
                _g.FillRectangle(brshBack, RectBackground)
            Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT

                'Getting the vertical gradient
                BackColor1 = ControlPaint.Dark(m_BackColor, 0.01)
                BackColor2 = ControlPaint.Light(m_BackColor, 0.01)
                ' Alpha is forced to 255 so the gradient ends are opaque whatever the alpha of
                ' m_BackColor. Unlike the solid style, the gradient cases do not clear first.
                BackColor1 = Color.FromArgb(255, BackColor1.R, BackColor1.G, BackColor1.B)
                BackColor2 = Color.FromArgb(255, BackColor2.R, BackColor2.G, BackColor2.B)

                ' Vertical mode puts the first colour at the top, so this gives dark at the top
                ' and light at the bottom. The inverted style swaps them.
                brshBack = New Drawing2D.LinearGradientBrush(RectBackground, BackColor1, BackColor2, LinearGradientMode.Vertical)
                _g.FillRectangle(brshBack, RectBackground)

            Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_INVERTED

                'Getting the vertical gradient
                BackColor2 = ControlPaint.Dark(m_BackColor, 0.01)
                BackColor1 = ControlPaint.Light(m_BackColor, 0.01)
                BackColor1 = Color.FromArgb(255, BackColor1.R, BackColor1.G, BackColor1.B)
                BackColor2 = Color.FromArgb(255, BackColor2.R, BackColor2.G, BackColor2.B)

                brshBack = New Drawing2D.LinearGradientBrush(RectBackground, BackColor1, BackColor2, LinearGradientMode.Vertical)
                _g.FillRectangle(brshBack, RectBackground)

            Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR

                'Getting the vertical gradient
                BackColor2 = ControlPaint.Dark(m_BackColor, 0.01)
                BackColor1 = ControlPaint.Light(m_BackColor, 0.01)
                BackColor1 = Color.FromArgb(255, BackColor1.R, BackColor1.G, BackColor1.B)
                BackColor2 = Color.FromArgb(255, BackColor2.R, BackColor2.G, BackColor2.B)

                Dim lineargradientBrush As LinearGradientBrush
                lineargradientBrush = New LinearGradientBrush(RectBackground, BackColor1, BackColor2, LinearGradientMode.Vertical)

                ' The bell shape puts the second colour in the middle and the first at both edges,
                ' giving light edges and a dark middle. The inverted tubular style passes the
                ' colours swapped.
                lineargradientBrush.SetSigmaBellShape(0.5)
                _g.FillRectangle(lineargradientBrush, RectBackground)
                lineargradientBrush.Dispose()

            Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED

                'Getting the vertical gradient
                BackColor2 = ControlPaint.Dark(m_BackColor, 0.01)
                BackColor1 = ControlPaint.Light(m_BackColor, 0.01)
                BackColor1 = Color.FromArgb(255, BackColor1.R, BackColor1.G, BackColor1.B)
                BackColor2 = Color.FromArgb(255, BackColor2.R, BackColor2.G, BackColor2.B)

                Dim lineargradientBrush As LinearGradientBrush
                lineargradientBrush = New LinearGradientBrush(RectBackground, BackColor2, BackColor1, LinearGradientMode.Vertical)

                lineargradientBrush.SetSigmaBellShape(0.5)
                _g.FillRectangle(lineargradientBrush, RectBackground)
                lineargradientBrush.Dispose()

        End Select
        If brshBack IsNot Nothing Then brshBack.Dispose()

    End Sub

    ''' <summary>
    ''' Dibujado de la línea de media horizontal de esta serie
    ''' </summary>
    Private Sub m_DrawCalculationAverageVertical(ByVal r As Rectangle)

        ' With no X points there is no slot width to divide by.
        If m_lngNumX = 0 Then Return

        Dim i As Integer
        Dim yy1 As Long
        Dim yy2 As Long
        Dim yyant As Long

        Dim lngNumY As Integer         'Number of data series
        lngNumY = UBound(m_arrSeries)

        Dim xx As Single
        ' Plotted y is yy1 - yy2, where the middle terms cancel to r.Bottom - (value - MinY) /
        ' RangeY * r.Height. With Bottom 300, Height 200, MinY 0 and RangeY 100, a value of 25
        ' lands at y 250.
        yy1 = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

        'Getting the initial point depending on the chart style
        Dim xxWidth As Single
        ' Bar-like styles start at the centre of the first slot, and the point style starts 15 px
        ' in. Other styles leave xx and xxWidth at 0.
        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or _
        m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or _
        m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or _
        m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or _
        m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Then

            xxWidth = r.Width / m_lngNumX
            xx = r.Left + xxWidth / 2

        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_POINT Then

            xxWidth = r.Width / m_lngNumX
            xx = r.Left + 15

        End If

        ' -1 marks "no previous point", so the first value only seeds yyant and segments start at
        ' the second value.
        yyant = -1

        'Paint it
        For i = 0 To UBound(m_arrCalculation)
            Try
                yy2 = (m_arrCalculation(i) - m_dblSeriesMinY) / _
                m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                If yyant <> -1 Then
                    ' Each segment runs from the previous slot, one xxWidth to the left, to the
                    ' current one.
                    _g.DrawLine(m_CalculationLineStyle, CInt(xx - xxWidth), CInt(yy1 - yyant), CInt(xx), CInt(yy1 - yy2))
                End If
                yyant = yy2
                xx = xx + xxWidth
            Catch expErr As Exception

            End Try
        Next i

    End Sub

    ''' <summary>
    ''' Dibujado de la línea de media horizontal de esta serie
    ''' </summary>
    Private Sub m_DrawCalculationAverageHorizontal(ByVal r As Rectangle)

        If m_lngNumX = 0 Then Return

        Dim i As Integer
        Dim xx1 As Long
        Dim xx2 As Long
        Dim xxant As Long

        Dim lngNumY As Integer         'Number of data series
        lngNumY = UBound(m_arrSeries)

        Dim yy As Single
        ' Plotted x is xx1 + xx2, where the middle terms cancel to r.Left + (value - MinY) /
        ' RangeY * r.Width. A value of 25 over a range of 100 on a 200-wide rectangle lands 50 px
        ' right of r.Left.
        xx1 = r.Left + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width

        'Getting the initial point depending on the chart style
        Dim yyWidth As Single
        ' Only the horizontal bar style sets a start and slot height. Any other style leaves yy
        ' and yyWidth at 0.
        If m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then

            yyWidth = r.Height / m_lngNumX
            yy = r.Top + yyWidth / 2

        End If

        xxant = -1

        'Paint it
        For i = 0 To UBound(m_arrCalculation)
            Try
                xx2 = (m_arrCalculation(i) - m_dblSeriesMinY) / _
                m_dblSeriesRangeY * r.Width - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width
                If xxant <> -1 Then
                    _g.DrawLine(m_CalculationLineStyle, CInt(xx1 + xxant), CInt(yy - yyWidth), CInt(xx1 + xx2), CInt(yy))
                End If
                xxant = xx2
                yy = yy + yyWidth
            Catch expErr As Exception

            End Try
        Next i

    End Sub

    ''' <summary>
    ''' Dibujado de la línea de media vertical de esta serie
    ''' </summary>
    Private Sub m_DrawCalculationHorizontal(ByVal r As Rectangle)
        ' Calculation styles not listed here draw nothing.
        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_PARETO, CALCULATION.CALCULATION_TOP_LINE
                m_DrawCalculationAverageHorizontal(r)
            Case CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_SPLINE
                m_DrawCalculationAverageSplineHorizontal(r)
        End Select
    End Sub

    ''' <summary>
    ''' Dibujado de la línea de media vertical de esta serie
    ''' </summary>
    Private Sub m_DrawCalculationVertical(ByVal r As Rectangle)

        ' Scatter and bubble charts always take the 2D spline path, whatever the calculation
        ' style.
        If m_lngStyle = STYLE2D3D.STYLE2D_SCATTER Or m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Then
            m_DrawCalculationAverageSpline2D(r)
            Return
        End If

        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_PARETO, CALCULATION.CALCULATION_TOP_LINE
                m_DrawCalculationAverageVertical(r)
            Case CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_SPLINE
                m_DrawCalculationAverageSplineVertical(r)
        End Select
    End Sub

    ''' <summary>
    ''' Verdadero cuando el gráfico requerido es una forma de pastel
    ''' </summary>
    Private Function m_blnIsPie() As Boolean
        m_blnIsPie = (m_lngStyle = STYLE2D3D.STYLE2D_PIE Or _
            m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or _
            m_lngStyle = STYLE2D3D.STYLE3D_PIE Or _
            m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT)
    End Function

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

        ' Any exception is swallowed, so padding may stop partway with later arrays left short.
        Try
            Dim lngNumColors As Integer    'Number of series
            Dim lngNumX As Integer
            Dim lngNumY As Integer

            ' With no series all counts are 0 and nothing gets padded.
            If Not IsArray(m_arrSeries) Then
                lngNumY = 0
                lngNumX = 0
            Else
                lngNumY = m_arrSeries.Length
                lngNumX = m_arrSeries(0).Count
            End If

            'Getting the number of series depending of the exhibition style
            If m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or _
            m_lngStyle = STYLE2D3D.STYLE2D_PIE Or _
            m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT Or _
            m_lngStyle = STYLE2D3D.STYLE3D_PIE Then
                ' Pie styles colour each item and all others colour each series. Colour, fill and
                ' line arrays are sized by this count, while legends and pictures follow the
                ' series count.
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
                ' ReDim takes an upper bound, so the array ends with lngNumX + 1 slots. The loop
                ' fills up to lngNumX - 1 and the extra slot stays Nothing, so a later call with
                ' the same count pads nothing.
                ReDim Preserve m_arrItemsLegend(lngNumX)
                Do While lngCurrentSize < lngNumX
                    ' Default names are zero-based: "Item 0", "Item 1" and so on.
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
                ReDim Preserve m_arrItemsHighlight(lngNumX)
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
                ReDim Preserve m_arrSeriesColor(lngNumColors)
                Do While lngCurrentSize < lngNumColors
                    ' Only missing slots get random colours. Colours already set are kept, and
                    ' longer arrays are never trimmed.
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
                ReDim Preserve m_arrSeriesFillStyle(lngNumColors)
                Do While lngCurrentSize < lngNumColors
                    ' Alpha 0 makes default fill brushes fully transparent.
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
                ReDim Preserve m_arrSeriesLineStyle(lngNumColors)
                Dim objPen As Pen
                Do While lngCurrentSize < lngNumColors
                    objPen = New Pen(Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255), 3)
                    ' Rnd is below 1, so this yields 0 to 3.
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

            'Getting the number of legends in the series
            If Not IsArray(m_arrSeriesLegend) Then
                lngCurrentSize = 0
            Else
                lngCurrentSize = m_arrSeriesLegend.Length
            End If
            If lngCurrentSize < lngNumY Then
                ReDim Preserve m_arrSeriesLegend(lngNumY)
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
                ReDim Preserve m_arrSeriesPictures(lngNumY)
                Do While lngCurrentSize < lngNumY
                    ' Missing pictures get a blank 10x10 bitmap.
                    m_arrSeriesPictures(lngCurrentSize) = New Bitmap(10, 10)
                    lngCurrentSize = lngCurrentSize + 1
                Loop
            End If

        Catch expErr As Exception

        End Try
    End Sub

    'Chart compositing
    <Description("Gestiona todo el dibujado de cada una de las gráficas y compone el bitmap final")> _
    Private Sub m_RefreshComposite()

        Dim i As Integer

        Dim lngCurrentWidth As Integer
        Dim lngMaxYAxisLeftWidth As Integer
        Dim lngMaxYAxisRightWidth As Integer

        'Validating the charts to compose
        For i = 2 To m_Charts.Count
            ' Validation starts at the second entry of the 1-based collection, so the first is not
            ' validated here.
            m_Charts(i).ValidateParameters()
        Next i

        'Getting the current with of the Y axis
        For i = 1 To m_Charts.Count
            lngCurrentWidth = m_Charts(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT)
            lngMaxYAxisLeftWidth = Math.Max(lngCurrentWidth, lngMaxYAxisLeftWidth)
            lngCurrentWidth = m_Charts(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_RIGHT)
            lngMaxYAxisRightWidth = Math.Max(lngCurrentWidth, lngMaxYAxisRightWidth)
        Next i

        ' The widest left and right Y axes over all charts are applied here before drawing, so
        ' m_rectChart leaves room for every chart's axes.
        YAxisLeftWidth = lngMaxYAxisLeftWidth
        YAxisRightWidth = lngMaxYAxisRightWidth
        ' This must run before the loop, because it sets m_rectChart, which the loop hands to
        ' every other chart.
        Call m_RefreshGraph(True)

        'Compositing the chart
        For i = 2 To m_Charts.Count
            m_Charts(i).Autorefresh = False
            m_Charts(i).CompositeMode = True
            ' Sharing this inner rectangle keeps all layers on the same plot area. Charts later in
            ' the collection draw on top of earlier ones.
            m_Charts(i).ChartInnerRectangle = m_rectChart
            m_Charts(i).RefreshChart(Image)
        Next i

        'UpdateImage
        Invalidate()

    End Sub


    ''' <summary>
    ''' Refresco del gráfico; esta función llama a las demás
    ''' </summary>
    Public Sub RefreshChart(ByVal canvas As Bitmap)

        m_RefreshGraph(canvas)

    End Sub

    ''' <summary>
    ''' Refresyo del gráfico y llamada a la función que refresca el gráfico
    ''' </summary>
    <Description("Refresco del gráfico; esta función llama a las demás")> _
    Private Sub m_RefreshGraph(Optional ByVal blnForce As Boolean = False)

        'Return if the autorefresh option is set to false
        If Not DesignMode And Not (m_blnAutoRefresh Or blnForce) Then Return

        'Getting the width and the height available
        'so we can generate our image with the proper size
        Dim lngWidth As Integer
        Dim lngHeight As Integer

        Try

            'Getting the width and the height that we need
            lngWidth = Math.Max(Width, m_intMarginLeft + m_intMarginRight + 60)
            ' Keeps the bitmap 60 px larger than the margins in each direction, even when the
            ' control is smaller.
            lngHeight = Math.Max(Height, m_intMarginTop + m_intMarginBottom + 60)
            ' The size is scaled from 72 dpi, so a 400-wide control at resolution 144 gives an
            ' 800-px bitmap.
            m_surface = New Bitmap(CInt(lngWidth * m_lngResolution / 72), _
                                   CInt(lngHeight * m_lngResolution / 72))   'Bitmap to double - buffer the image pattern

            ' Setting the resolution keeps the bitmap's physical size equal to the control's size
            ' at 72 dpi.
            m_surface.SetResolution(m_lngResolution, m_lngResolution)

            'Call the rutine to refresh the graph in our bitmap
            m_RefreshGraph(m_surface)

        Catch expErr As ApplicationException
            ' Only ApplicationException is caught and shown. Other exceptions reach the caller.
            MessageBox.Show(expErr.ToString)
        End Try

    End Sub

End Class
