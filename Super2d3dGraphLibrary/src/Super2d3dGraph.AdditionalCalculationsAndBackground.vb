' Derives one extra value per data point from all series into m_arrCalculation, then draws it as a
' line across horizontal bar graphs. The value is the largest-magnitude value, a smoothed average,
' or a scaled running total. Double.MinValue marks a point with no value, from the calculation
' through to drawing, where such points are not drawn. The same partial class also paints the
' control background and an optional front layer over the full client rectangle. It refreshes all
' charts after copying the first chart's layout to the rest, and classifies the current style as
' pie-like or point-based.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Bitmap
Imports System.Drawing.Image
Imports System.Math
Imports System.Windows.Forms

Partial Public Class Super2d3dGraph
	Inherits System.Windows.Forms.UserControl
	Implements System.ICloneable

#Region "Attributes, Graph Elements & Data"
	'Attributes, Graph Elements & Data
    'Data (we use arrays for direct references)
    '2d array where we store data: first index=Series, second index=Point
    'draw objects windows


#End Region

#Region "Public Properties"

#End Region

#Region "Additional Calculation Methods"
	'additional calculations for 2d/3d column graph
    Private Sub m_DoCalcAdditional()
        ' Fills m_arrCalculation with one value per point, combining every series at that point
        ' according to m_CalculationStyle. A style not named in the Select leaves the resized
        ' array holding zeros.
        Dim i As Integer
        Dim j As Integer
        Dim lngMaxPoints As Integer
        Dim lngNumSeries As Integer
        Dim dblTemp As Double
        Dim dblValue As Double
        Dim dblSum As Double
        Dim arrRawCalculation() As Double

        If Not (IsArray(m_arrSeries)) Then Exit Sub

        ' The point count comes from series 0 alone, so longer series are cut to that length. The
        ' Count >= j checks below let shorter series drop out of later points.
        lngMaxPoints = m_arrSeries(0).Count
        lngNumSeries = UBound(m_arrSeries) + 1

        ' Both arrays get one slot per point. The raw array keeps unsmoothed values, so the
        ' averaging pass below reads the original neighbours rather than ones it has already
        ' overwritten.
        ReDim m_arrCalculation(lngMaxPoints - 1)
        ReDim arrRawCalculation(lngMaxPoints - 1)

        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_TOP_LINE, CALCULATION.CALCULATION_TOP_SPLINE
                'top line and top spline
                For j = 1 To lngMaxPoints
                    dblTemp = Double.MinValue
                    ' Whether points are arrays is decided from series 0 only. When they are, as
                    ' with date/time x values, the value is each array's last element, and every
                    ' series is read that way.
                    If IsArray(m_arrSeries(0)(j - 1)) Then
                        For i = 1 To lngNumSeries
                            If m_arrSeries(i - 1).Count >= j AndAlso m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1))) IsNot Nothing Then
                                ' Keeps the value with the largest magnitude but retains its sign:
                                ' values 5, -8 and 3 give -8. A point that no series fills stays
                                ' Double.MinValue.
                                If dblTemp = Double.MinValue Or Abs(dblTemp) < Abs(m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1)))) Then
                                    dblTemp = m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1)))
                                End If
                            End If
                        Next
                    Else
                        For i = 1 To lngNumSeries
                            If m_arrSeries(i - 1).Count >= j AndAlso m_arrSeries(i - 1)(j - 1) IsNot Nothing Then
                                If dblTemp = Double.MinValue Or Abs(dblTemp) < Abs(m_arrSeries(i - 1)(j - 1)) Then
                                    dblTemp = m_arrSeries(i - 1)(j - 1)
                                End If
                            End If
                        Next
                    End If
                    arrRawCalculation(j - 1) = dblTemp
                Next
                ' Top line and top spline are not smoothed; the raw per-point values are used as
                ' they are.
                For j = 1 To lngMaxPoints
                    m_arrCalculation(j - 1) = arrRawCalculation(j - 1)
                Next

            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_AVERAGE_SPLINE
                'average & spline average
                For j = 1 To lngMaxPoints
                    ' The sum stays Double.MinValue until the first present value, so a point with
                    ' no values can be told apart from one whose values sum to zero.
                    dblSum = Double.MinValue
                    If IsArray(m_arrSeries(0)(j - 1)) Then
                        For i = 1 To lngNumSeries
                            If m_arrSeries(i - 1).Count >= j Then
                                'If datetime on x axis we can't use m_arrSeries(i - 1)(j - 1) unless this element is an array
                                If m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1))) IsNot Nothing Then
                                    If dblSum = Double.MinValue Then
                                        dblSum = 0
                                    End If
                                    dblSum = dblSum + m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1)))
                                End If
                            End If
                        Next
                    Else
                        For i = 1 To lngNumSeries
                            If m_arrSeries(i - 1).Count >= j AndAlso m_arrSeries(i - 1)(j - 1) IsNot Nothing Then
                                If dblSum = Double.MinValue Then
                                    dblSum = 0
                                End If
                                dblSum = dblSum + m_arrSeries(i - 1)(j - 1)
                            End If
                        Next
                    End If
                    If dblSum = Double.MinValue Then
                        arrRawCalculation(j - 1) = Double.MinValue
                    Else
                        ' Divides by the total number of series, not by how many had a value:
                        ' three series holding 2, 4 and nothing give 6 / 3 = 2.
                        arrRawCalculation(j - 1) = dblSum / lngNumSeries
                    End If
                Next
                'first an last point are only average of available points
                m_arrCalculation(0) = arrRawCalculation(0)
                m_arrCalculation(lngMaxPoints - 1) = arrRawCalculation(lngMaxPoints - 1)
                'middle point are average of us and neighbors
                For j = 2 To lngMaxPoints - 1
                    ' i is reused here as the count, zero to three, of raw values entering this
                    ' middle point's average.
                    i = 0
                    m_arrCalculation(j - 1) = 0
                    ' The point and each neighbour that has a value are added and counted.
                    ' Raw 3, 6, 9 give a middle of 6. Only when all three are missing is the
                    ' result Double.MinValue.
                    If arrRawCalculation(j - 2) > Double.MinValue Then
                        m_arrCalculation(j - 1) = m_arrCalculation(j - 1) + arrRawCalculation(j - 2)
                        i = i + 1
                    End If
                    If arrRawCalculation(j - 1) > Double.MinValue Then
                        m_arrCalculation(j - 1) = m_arrCalculation(j - 1) + arrRawCalculation(j - 1)
                        i = i + 1
                    End If
                    If arrRawCalculation(j) > Double.MinValue Then
                        m_arrCalculation(j - 1) = m_arrCalculation(j - 1) + arrRawCalculation(j)
                        i = i + 1
                    End If
                    If i > 0 Then
                        m_arrCalculation(j - 1) = m_arrCalculation(j - 1) / i
                    Else
                        m_arrCalculation(j - 1) = Double.MinValue
                    End If
                Next

            Case CALCULATION.CALCULATION_PARETO
                'Pareto diagram
                dblSum = 0
                ' Each point's series values are averaged as in the average style, and
                ' arrRawCalculation keeps the running total of those averages. Points without
                ' values add nothing and stay Double.MinValue.
                For j = 1 To lngMaxPoints
                    dblTemp = Double.MinValue
                    If IsArray(m_arrSeries(0)(j - 1)) Then
                        For i = 1 To lngNumSeries
                            If m_arrSeries(i - 1).Count >= j AndAlso m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1))) IsNot Nothing Then
                                If dblTemp = Double.MinValue Then
                                    dblTemp = 0
                                End If
                                dblTemp = dblTemp + m_arrSeries(i - 1)(j - 1)(UBound(m_arrSeries(i - 1)(j - 1)))
                            End If
                        Next
                    Else
                        For i = 1 To lngNumSeries
                            If m_arrSeries(i - 1).Count >= j AndAlso m_arrSeries(i - 1)(j - 1) IsNot Nothing Then
                                If dblTemp = Double.MinValue Then
                                    dblTemp = 0
                                End If
                                dblTemp = dblTemp + m_arrSeries(i - 1)(j - 1)
                            End If
                        Next
                    End If
                    If dblTemp > Double.MinValue Then
                        dblTemp = dblTemp / lngNumSeries
                        dblSum = dblSum + dblTemp
                        arrRawCalculation(j - 1) = dblSum
                    Else
                        arrRawCalculation(j - 1) = Double.MinValue
                    End If
                Next
                'translate sum to values in series
                For j = 1 To lngMaxPoints
                    If arrRawCalculation(j - 1) > Double.MinValue Then
                        ' Scales each running total by the grand total in dblSum, so the last
                        ' valued point lands at m_dblSeriesMinY + m_dblSeriesRangeY. Averages 5, 3
                        ' and 2 give totals 5, 8 and 10; with MinY 0 and range 100 the line runs
                        ' 50, 80, 100.
                        m_arrCalculation(j - 1) = m_dblSeriesMinY + m_dblSeriesRangeY * arrRawCalculation(j - 1) / dblSum
                    Else
                        m_arrCalculation(j - 1) = arrRawCalculation(j - 1)
                    End If
                Next
        End Select
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Resets every chart's left y-axis current width to 0. Charts after the first take its
    ''' margins, legend alignment, size and resolution. Only then are zoom and scale parameters
    ''' validated and the graph redrawn, so the redraw sees the copied layout. m_Charts is indexed
    ''' from 1.
    ''' </summary>
    Public Sub RefreshChart()
        Dim i As Integer

        m_blnCompositing = False
        For i = 1 To m_Charts.Count
            m_Charts.Item(i).YAxisCurrentWidth(STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT) = 0
            If i > 1 Then
                m_Charts.Item(i).MarginLeft = m_Charts.Item(1).MarginLeft
                m_Charts.Item(i).MarginRight = m_Charts.Item(1).MarginRight
                m_Charts.Item(i).MarginTop = m_Charts.Item(1).MarginTop
                m_Charts.Item(i).MarginBottom = m_Charts.Item(1).MarginBottom
                m_Charts.Item(i).LegendAlignment = m_Charts.Item(1).LegendAlignment
                m_Charts.Item(i).Width = m_Charts.Item(1).Width
                m_Charts.Item(i).height = m_Charts.Item(1).height
                m_Charts.Item(i).Resolution = m_Charts.Item(1).Resolution
            End If
        Next
        Me.ValidateZoomScaleParameters()
        m_RefreshGraph(True)
    End Sub


    ''' <summary>
    ''' Paints the whole control through _g according to m_BackStyle. Gradients are built from
    ''' m_BackColor darkened and lightened by a 0.01 factor.
    ''' </summary>
    Private Sub m_DrawBackground()
        Dim rect As Drawing.Rectangle
        Dim startColor As Drawing.Color, endColor As Drawing.Color

        ' Width and height are one less than the control's, so a control one pixel wide or tall
        ' gives an empty rectangle and nothing is drawn.
        rect = New Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        If rect.Width > 0 And rect.Height > 0 Then
            Select Case m_BackStyle
                Case STYLEBACKGROUND.STYLEBACKGROUND_IMAGE
                    If Me.m_BackgroundImage IsNot Nothing Then
                        ' Stretches the image over the rectangle; with no image set, the area is
                        ' left as it was.
                        _g.g.DrawImage(m_BackgroundImage, rect)
                    End If
                Case STYLEBACKGROUND.STYLEBACKGROUND_SOLID
                    Using br As New System.Drawing.SolidBrush(m_BackColor)
                        _g.FillRectangle(br, rect)
                    End Using
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT
                    startColor = ControlPaint.Dark(m_BackColor, 0.01F)
                    endColor = ControlPaint.Light(m_BackColor, 0.01F)
                    ' Alpha is forced to 255 so the gradient is opaque even when m_BackColor is
                    ' partly transparent.
                    startColor = Color.FromArgb(255, startColor.R, startColor.G, startColor.B)
                    endColor = Color.FromArgb(255, endColor.R, endColor.G, endColor.B)
                    ' Vertical mode runs from the top edge to the bottom, so this style is dark at
                    ' the top and light at the bottom; the inverted style below swaps the two
                    ' colours.
                    Using br As New System.Drawing.Drawing2D.LinearGradientBrush(rect, startColor, endColor, Drawing2D.LinearGradientMode.Vertical)
                        _g.FillRectangle(br, rect)
                    End Using
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_INVERTED
                    endColor = ControlPaint.Dark(m_BackColor, 0.01F)
                    startColor = ControlPaint.Light(m_BackColor, 0.01F)
                    startColor = Color.FromArgb(255, startColor.R, startColor.G, startColor.B)
                    endColor = Color.FromArgb(255, endColor.R, endColor.G, endColor.B)
                    Using br As New System.Drawing.Drawing2D.LinearGradientBrush(rect, startColor, endColor, Drawing2D.LinearGradientMode.Vertical)
                        _g.FillRectangle(br, rect)
                    End Using
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR
                    endColor = ControlPaint.Dark(m_BackColor, 0.01F)
                    startColor = ControlPaint.Light(m_BackColor, 0.01F)
                    startColor = Color.FromArgb(255, startColor.R, startColor.G, startColor.B)
                    endColor = Color.FromArgb(255, endColor.R, endColor.G, endColor.B)
                    Dim lgb2 As Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, startColor, endColor, Drawing2D.LinearGradientMode.Vertical)
                    ' A bell shape centred at 0.5 puts the end colour, here the dark one, in the
                    ' middle of the height, fading to the light start colour at the top and bottom
                    ' edges.
                    lgb2.SetSigmaBellShape(0.5F)
                    _g.FillRectangle(lgb2, rect)
                    lgb2.Dispose()
                Case STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED
                    endColor = ControlPaint.Dark(m_BackColor, 0.01F)
                    startColor = ControlPaint.Light(m_BackColor, 0.01F)
                    startColor = Color.FromArgb(255, startColor.R, startColor.G, startColor.B)
                    endColor = Color.FromArgb(255, endColor.R, endColor.G, endColor.B)
                    ' The colours are passed in swapped order, so the middle is light and the top
                    ' and bottom edges are dark.
                    Dim lgb2 As Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, endColor, startColor, Drawing2D.LinearGradientMode.Vertical)
                    lgb2.SetSigmaBellShape(0.5F)
                    _g.FillRectangle(lgb2, rect)
                    lgb2.Dispose()
                Case STYLEBACKGROUND.STYLEBACKGROUND_TRANSPARENT
                    ' Nothing is painted; instead the control is hidden and shown again, which has
                    ' the area it covers drawn anew.
                    Me.Visible = False
                    Me.Visible = True
            End Select
        End If
    End Sub


    ''' <summary>
    ''' When m_FrontLayerShow is set, covers the same full rectangle as the background with
    ''' m_FrontLayerColor. A partly transparent colour tints what is already drawn, while a fully
    ''' opaque one hides it.
    ''' </summary>
    Private Sub m_DrawFrontLayer()
        Dim rect As Drawing.Rectangle

        If m_FrontLayerShow Then
            rect = New Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            Using br As New System.Drawing.SolidBrush(m_FrontLayerColor)
                _g.FillRectangle(br, rect)
            End Using
        End If
    End Sub


#End Region

#Region "Additional Calculations Draw"
	'draw calculations for climate or HLOC kind of graphs
    Private Sub m_DrawCalculationAverageHorizontal(ByVal r As Drawing.Rectangle)
        ' Draws the calculation line for a horizontal bar graph. Values run along the width of r
        ' and points run down its height, one row per point.
        Dim i As Integer
        Dim lngX As Long
        Dim lngY As Long
        Dim lngYPrevious As Long
        Dim lngNumSeries As Integer
        Dim dblY As Double
        Dim dblDY As Double

        ' With no x points there are no rows to place values on, and the row height below would
        ' divide by zero.
        If m_lngNumX = 0 Then Exit Sub
        lngNumSeries = UBound(m_arrSeries)

        ' lngX is the x position of m_dblSeriesMiddleY, and lngY is measured from it, so lngX +
        ' lngY equals r.Left + (value - MinY) / range * width. With r.Left 10, width 200, MinY 0,
        ' range 100 and middle 20, lngX = 50; a value of 60 gives lngY = 80 and x = 130.
        lngX = r.Left + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width

        If m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
            ' Row height splits the full height by m_lngNumX, and the first point sits in the
            ' middle of the first row. A height of 300 with 3 points gives rows 100 apart,
            ' starting at r.Top + 50.
            dblDY = r.Height / m_lngNumX
            dblY = r.Top + dblDY / 2
        End If

        ' Long.MinValue means no point has been drawn yet.
        lngYPrevious = Long.MinValue
        ' Catch keeps a failure at one point, such as a value too large for Long, from ending the
        ' whole line.
        For i = 0 To UBound(m_arrCalculation)
            Try
                If m_arrCalculation(i) > Double.MinValue Then
                    ' Assigning to Long rounds the pixel offset to a whole number.
                    lngY = (m_arrCalculation(i) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Width - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width
                    If lngYPrevious <> Long.MinValue Then
                        ' Each segment runs from the previous value, one row up, to the current
                        ' value on this row.
                        _g.DrawLine(m_CalculationLineStyle, CSng(lngX + lngYPrevious), CSng(dblY - dblDY), CSng(lngX + lngY), CSng(dblY))
                    End If
                    lngYPrevious = lngY
                End If
                ' The row position advances for every point, valued or not, so each value stays on
                ' its own row.
                dblY = dblY + dblDY
            Catch ex As Exception
                'out of range
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Routes to the straight or the spline drawing according to m_CalculationStyle; any other
    ''' style draws no calculation line.
    ''' </summary>
    Private Sub m_DrawCalculationHorizontal(ByVal r As Drawing.Rectangle)
        Select Case m_CalculationStyle
            Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_PARETO, CALCULATION.CALCULATION_TOP_LINE
                m_DrawCalculationAverageHorizontal(r)
            Case CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_SPLINE
                m_DrawCalculationAverageSplineHorizontal(r)
        End Select
    End Sub

    ''' <summary>
    ''' True for the 2d and 3d pie and doughnut styles.
    ''' </summary>
    Protected Function m_blnIsPie() As Boolean
        'to avoid many if (m_lngStyle = PIE2D or m_lngStyle = STYLE3D_PIE ...) in other parts
        Return m_lngStyle = STYLE2D3D.STYLE2D_PIE Or m_lngStyle = STYLE2D3D.STYLE2D_DOUGHNUT Or m_lngStyle = STYLE2D3D.STYLE3D_PIE Or m_lngStyle = STYLE2D3D.STYLE3D_DOUGHNUT
    End Function

    ''' <summary>
    ''' True for the listed line, point, area, spline, XY, gauge and radar styles, and for any style
    ''' number of 120 or above. Or evaluates every comparison, which has no side effects here.
    ''' </summary>
    Protected Function m_blnIsDotty() As Boolean
        'to avoid many if (m_lngStyle = STYLE2D_STACKED_AREA or m_lngStyle = STYLE2D_LINE or m_lngStyle = STYLE2D_XY...) in other parts
        Return m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE2D_LINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_SPLINE_AREA Or m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Or m_lngStyle >= 120 Or m_lngStyle = STYLE2D3D.STYLE2D_GAUGE Or m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE3D_SPLINE Or m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_AREA Or m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA Or m_lngStyle = STYLE2D3D.STYLE2D_RADAR
    End Function

#End Region

#Region "Graph Background"

#End Region

#Region "Graph Foreground"

#End Region

End Class
