' Converts chart data, given either as values or as series and item indexes, into pixel positions
' by scaling each axis into the chart rectangle and passing the result to the class's XY
' projection. It also finds the screen position near a given X or Z value, picks a colour for one
' triangle of a triangle surface chart, and sets the Graphics quality hints. Data sits in
' m_arrDblSeries as series, then item, then an (x, y, z) triple. Every position lookup ends in
' GetScreenPositionByXYZValues, which depends on the range, minimum and axis fields being set
' before it is called. The file also declares a depth comparer for quads and the delegate types
' used for paint, drag and value events.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

    'for quick reference, one value corresponding
    'to each entry in m_arrDblSeries()

    'those are used to map each pair of numbers 
    'into a screen point to draw

    'also used for 3d plots

    'also used for 3d plots


    'graphic region for chart


    ''' <summary>
    ''' Gets the screen position for a given serie index and point index value
    ''' Note that output value are subject to rotation (based on SerieElevation)
    ''' </summary>
    Public Function GetScreenPositionByIndexes(ByVal serieIndex As Integer, ByVal itemIndex As Integer) As Point
        ' Any exception, for example from a negative index that passes the checks below, also
        ' yields (-1, -1).
        Try
            If m_arrSeries Is Nothing OrElse _
                serieIndex >= m_arrDblSeries.Length OrElse _
                itemIndex >= m_arrDblSeries(serieIndex).Length Then
                Return New Point(-1, -1)
            End If
            ' Index 0 of each item is x, index 1 is y and index 2 is z.
            Dim x = m_arrDblSeries(serieIndex)(itemIndex)(0)
            Dim y = m_arrDblSeries(serieIndex)(itemIndex)(1)
            Dim z = m_arrDblSeries(serieIndex)(itemIndex)(2)
            Return Me.GetScreenPositionByXYZValues(x, y, z)
        Catch ex As Exception
            Return New Point(-1, -1)
        End Try
    End Function


    ''' <summary>
    ''' Gets the screen position for the given XYZ values
    ''' Note that the points are subject to rotation based on SerieElevation and SerieRotation
    ''' </summary>
    Public Function GetScreenPositionByXYZValues(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Point
        ' A zero range on any axis returns (-1000, -1000), which avoids a division by zero and
        ' differs from the (-1, -1) returned by the index lookup.
        If m_dblSeriesRangeX = 0 Or m_dblSeriesRangeY = 0 Or m_dblSeriesRangeZ = 0 Then
            Return New Point(-1000, -1000)
        End If

        ' Each value is normalised against its range, scaled to the chart size, flipped by the
        ' direction sign and offset by the axis start. For example, x = 15 with min 10, range 20,
        ' width 400, start 50 and direction 1 gives 50 + 0.25 * 400 = 150. z is scaled by the
        ' width, not a depth.
        Dim x3 As Double = m_XAxisStart + m_XAxisDirection * (x - m_dblSeriesMinX) / m_dblSeriesRangeX * m_rectChart.Width
        Dim y3 As Double = m_YAxisStart + m_YAxisDirection * (y - m_dblSeriesMinY) / m_dblSeriesRangeY * m_rectChart.Height
        Dim z3 As Double = m_ZAxisStart + m_ZAxisDirection * (z - m_dblSeriesMinZ) / m_dblSeriesRangeZ * m_rectChart.Width

        m_XYZ_applyScale = True
        ' The projection receives z3, y3, x3 in that order, after m_XYZ_applyScale is set to True.
        Dim pf = Me.m_transformToXY(Me.m_rectChart, z3, y3, x3)
        ' CInt rounds to the nearest pixel, with halves going to the even number.
        Dim p As New Point(CInt(pf.X), CInt(pf.Y))

        Return p
    End Function


    '''' <summary>
    '''' for a given X Value, gets the screen position of a nearby point
    '''' </summary>
    Private Function m_GetScreenPositionByXValue(ByVal x As Double) As Point

        ' Starting at MaxValue means the first item always becomes the current best.
        Dim dblDist As Double = Double.MaxValue
        Dim dblLastY, dblLastZ As Double
        Dim lngIndex As Integer = 0
        Dim dblCurrentX, dblCurrentY, dblCurrentZ As Double
        Dim dblTempSum, dblTempY As Double
        Dim i, j As Integer

        For i = 0 To m_arrDblSeries.GetUpperBound(0)
            For j = 0 To m_arrDblSeries(i).GetUpperBound(0)
                dblCurrentX = m_arrDblSeries(i)(j)(0)
                ' Despite its name, dblTempY is the item's z offset from the minimum z. The score
                ' is the squared x distance plus that offset squared times the z direction. For
                ' example, item x 3 with target 2, offset 4 and direction 1 scores 1 + 16 = 17. A
                ' negative direction makes large offsets lower the score.
                dblTempY = m_arrDblSeries(i)(j)(2) - m_dblSeriesMinZ
                'for now, only used for surface charts

                dblTempSum = (dblCurrentX - x) * (dblCurrentX - x) + _
                  (dblTempY * dblTempY * m_ZAxisDirection)

                If dblTempSum < dblDist Then
                    dblDist = dblTempSum
                    ' The previous best values and lngIndex are tracked, but only the current best
                    ' reaches the result.
                    dblLastZ = dblCurrentZ
                    dblLastY = dblCurrentY
                    dblCurrentY = m_arrDblSeries(i)(j)(1)
                    dblCurrentZ = dblTempY
                    If lngIndex = 0 Then
                        dblLastZ = dblCurrentZ
                        dblLastY = dblCurrentY
                    End If
                    lngIndex += 1
                End If
            Next j
        Next i

        ' Returns the requested x together with the best item's y and z. If no item is scanned, y
        ' stays 0 and z falls back to the minimum z.
        Return Me.GetScreenPositionByXYZValues(x, dblCurrentY, dblCurrentZ + m_dblSeriesMinZ)
    End Function


    '''' <summary>
    '''' for a given Z Value, gets the screen position of a nearby point
    '''' </summary>
    Private Function m_GetScreenPositionByZValue(ByVal z As Double) As Point
        Dim dblDist As Double = Double.MaxValue
        Dim dblLastX, dblLastY As Double
        Dim dblCurrentX, dblCurrentY As Double
        Dim dblTempSum, dblTempX, dblTempZ As Double
        Dim lngIndex As Integer = 0
        Dim i, j As Integer

        For i = 0 To m_arrDblSeries.GetUpperBound(0)
            For j = 0 To m_arrDblSeries(i).GetUpperBound(0)
                ' This mirrors the X search with the axes swapped. The x offset from the minimum
                ' is weighted by the X direction, and the z distance is squared.
                dblTempX = m_arrDblSeries(i)(j)(0) - m_dblSeriesMinX
                'for now, only used for surface charts
                dblTempZ = m_arrDblSeries(i)(j)(2)

                dblTempSum = (dblTempZ - z) * (dblTempZ - z) + _
                  (dblTempX * dblTempX * m_XAxisDirection)

                If dblTempSum < dblDist Then
                    dblDist = dblTempSum
                    dblLastX = dblCurrentX
                    dblLastY = dblCurrentY
                    dblCurrentY = m_arrDblSeries(i)(j)(1)
                    dblCurrentX = dblTempX
                    If lngIndex = 0 Then
                        dblLastX = dblCurrentX
                        dblLastY = dblCurrentY
                    End If
                    lngIndex += 1
                End If
            Next j
        Next i

        Return Me.GetScreenPositionByXYZValues(dblCurrentX + m_dblSeriesMinX, dblCurrentY, z)
    End Function


    Public Function GetTriSurfaceColorByIndexes(ByVal seriesIndex As Integer, ByVal itemIndex As Integer) As Color
        ' Only triangle surface charts are allowed. Any other style throws.
        If (m_lngStyle <> STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE) Then
            Throw New Exception("GetTriSurfaceColorByIndexes() can only be called on SURFACE_TRIANGLE chart types")
        End If

        Dim uc As Color
        Dim uc2 As HsbColorUtil = Nothing
        Dim lc2 As HsbColorUtil = Nothing
        Dim lc As Color
        Dim greyScalePosition As Integer
        GetBoundColorsForSurface(uc, lc, uc2, lc2, greyScalePosition)

        ' Reads three consecutive items of series 0 starting at itemIndex, so itemIndex + 2 must
        ' be in range. Their average y is normalised. For example, y values 2, 4 and 6 with min 0
        ' and range 10 give v = 0.4.
        Dim v1 = m_arrDblSeries(0)(itemIndex)(1)
        Dim v2 = m_arrDblSeries(0)(itemIndex + 1)(1)
        Dim v3 = m_arrDblSeries(0)(itemIndex + 2)(1)
        Dim v = (((v1 + v2 + v3) / 3) - m_dblSeriesMinY) / m_dblSeriesRangeY

        Return Me.GetColorForSurfaceValue01(v, uc, lc, lc2, uc2)
    End Function


    Friend Sub ToggleQuality(ByVal newQuality As SmoothingMode)
        ' Works on the Graphics held inside the CustomGraphics wrapper.
        Dim g As Graphics = Me._g.g

        If g.SmoothingMode <> newQuality Then
            g.SmoothingMode = newQuality
        End If

        ' Pixel offset is set to HighSpeed for every quality setting.
        g.PixelOffsetMode = PixelOffsetMode.HighSpeed
        ' Any smoothing mode not listed here leaves the text and interpolation hints unchanged.
        Select Case newQuality
            Case SmoothingMode.AntiAlias
                If g.TextRenderingHint <> TextRenderingHint.AntiAlias Then
                    g.TextRenderingHint = TextRenderingHint.AntiAlias
                End If
                If g.InterpolationMode <> InterpolationMode.HighQualityBilinear Then
                    g.InterpolationMode = InterpolationMode.HighQualityBilinear
                End If

            Case SmoothingMode.HighQuality
                If g.TextRenderingHint <> TextRenderingHint.ClearTypeGridFit Then
                    g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                End If
                If g.InterpolationMode <> InterpolationMode.HighQualityBicubic Then
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                End If

            Case SmoothingMode.HighSpeed
                If g.TextRenderingHint <> TextRenderingHint.SystemDefault Then
                    g.TextRenderingHint = TextRenderingHint.SystemDefault
                End If
                If g.InterpolationMode <> InterpolationMode.NearestNeighbor Then
                    g.InterpolationMode = InterpolationMode.NearestNeighbor
                End If
        End Select

    End Sub


    Private Class SurfaceQuadComparerClass
        Implements IComparer(Of quad)

        Public Function Compare(ByVal q1 As quad, ByVal q2 As quad) As Integer Implements IComparer(Of quad).Compare
            ' The arguments are compared in reverse, so quads are sorted by descending z.
            Return q2.z.CompareTo(q1.z)
        End Function
    End Class

    ''' <summary>
    ''' Paint handlers receive the CustomGraphics wrapper, except BeforeEndPaint, which gets the raw
    ''' Graphics.
    ''' </summary>
    Public Delegate Sub AfterPaintEventHandler(ByVal g As CustomGraphics)
    Public Delegate Sub BeforeEndPaintEventHandler(ByVal g As Graphics)
    Public Delegate Sub BeginPaintEventHandler(ByVal g As CustomGraphics)

    Private Enum LICENSE_LEVEL As Integer
        LICENSE_STANDARD = 2
        LICENSE_PROFESSIONAL = 3
    End Enum

    Public Delegate Sub SelectionDragEndEventHandler(ByVal g As CustomGraphics)
    Public Delegate Sub SelectionDragStartEventHandler(ByVal g As CustomGraphics)
    Public Delegate Sub ValueClickEventHandler(ByVal g As CustomGraphics, ByVal serie As Integer, ByVal itemIndex As Integer)
    Public Delegate Sub ValueMouseOverEventHandler(ByVal g As CustomGraphics, ByVal serie As Integer, ByVal itemIndex As Integer)
End Class
