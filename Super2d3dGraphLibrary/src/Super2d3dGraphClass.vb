Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl

    'all the data in the graph as represented by enum STYLE2D3D
    'and its associated info

    'the array of core data series will is implemented as an array of arraylists:
    'the arraylists will hold either a single double for 2D series or an array of
    'double for 3D series (x, y, z).
    'Multiple 2D series typically represent parallel progressions in time
    'so XYZ(0) will be the front of the graph.
    'Multiple 3D series represent discrete 3D "hunks".


    'for determining how to render a point in floating point numbers
    'think of it as what number in the Y direction is 0
    ' 2005.02.18 broke into x, y, z axis starts

    'for determining whether to color the surface area

    'the graphics surface that is drawn on

    'for 2d3d surface stuff

    'for controlling direction of graph relative to the xy frame

    'for resampling data (subsampling, oversampling, and etc)

#Region "XYZ Core Data drawing methods"

    ''' <summary>
    ''' Draw or do not draw (just calculate things) the core data, treated as XYZ meshes
    ''' </summary>
    ''' <param name="r">The rectangle to graph in</param>
    ''' <param name="blnDraw">True to draw values, false to just calculate relative maxes</param>
    ''' <remarks></remarks>
    Private Sub m_DrawOrNotXYZScatter(ByVal r As Rectangle, ByVal blnDraw As Boolean)

        Dim pt As PointF
        Dim xyz(2) As Double
        Dim currentXyz As IEnumerator
        Dim lngIndex As Integer

        ' NEW FEB 18, 2005
        'preserve what i had in r for later
        m_DrawGridXYZ_Start(r, False, blnDraw)

        'loop thru each arraylist
        For intSeries As Integer = 0 To UBound(m_arrSeries)

            'get the enumerator for this arraylist
            'initialize the enumerator to the first element in the arraylist
            currentXyz = m_arrSeries(intSeries).GetEnumerator

            lngIndex = 0

            'increment the enumerator, exit if no more data
            Do While currentXyz.MoveNext

                ' A point that throws, for example one with fewer than three elements, is skipped
                ' before lngIndex is incremented. So lngIndex counts only the points that were
                ' transformed.
                Try

                    ' A non-array element returns from the whole method at once. Later points and
                    ' series are not drawn, and m_DrawGridXYZ_End is not reached.
                    If IsArray(currentXyz.Current) = False Then
                        Exit Sub
                    End If

                    'transform the data from enumerator to screen for drawing later
                    xyz(0) = m_XAxisStart + (m_XAxisDirection * (currentXyz.Current(0) - m_dblSeriesMinX) / (m_dblSeriesRangeX) * r.Width)
                    ' Each axis is mapped the same way: (value - min) / range, scaled to pixels,
                    ' multiplied by the direction, then offset by the axis start. For example,
                    ' with a Y min of 10 and a range of 40, y = 30 becomes 0.5 * r.Height, which
                    ' is 100 for a height of 200.
                    xyz(1) = m_YAxisStart + (m_YAxisDirection * ((currentXyz.Current(1) - m_dblSeriesMinY) / (m_dblSeriesRangeY) * r.Height))
                    ' Z is scaled by r.Width, the same as X, not by r.Height.
                    xyz(2) = m_ZAxisStart + (m_ZAxisDirection * ((currentXyz.Current(2) - m_dblSeriesMinZ) / (m_dblSeriesRangeZ) * r.Width))

                    ' m_transformToXY takes its coordinates in the order z, y, x.
                    pt = m_transformToXY(r, xyz(2), xyz(1), xyz(0))

                    If blnDraw Then

                        DrawPoint(pt, intSeries)

                        If m_blnShowValues Or m_blnHotSpots Then
                            ' The caption sits 15 pixels above the point and reads "x:y:z", with
                            ' each part in m_strValuesFormat.
                            m_vcc.AddCaption(New ValueCaption(intSeries, lngIndex, pt.X, pt.Y - 15, CDbl(currentXyz.Current(0)).ToString(m_strValuesFormat) & ":" & _
                                                            CDbl(currentXyz.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(currentXyz.Current(2)).ToString(m_strValuesFormat), 0, pt.X, pt.Y, 0.0F, 0.0F))
                        End If

                    End If

                    lngIndex += 1

                Catch ex As Exception
                    'if a problem, just skip to the next point
                End Try

            Loop

        Next

        m_DrawGridXYZ_End(r, blnDraw, False)

    End Sub

    ''' <summary>
    ''' Draw or do not draw (just calculate things) the core data, treated as XYZ lines
    ''' </summary>
    ''' <param name="r">The rectangle to graph in</param>
    ''' <param name="blnDraw">True to draw values, false to just calculate relative maxes</param>
    ''' <remarks></remarks>
    Private Sub m_DrawOrNotXYZLines(ByVal r As Rectangle, ByVal blnDraw As Boolean)

        Dim ptLast As PointF
        Dim pt As PointF
        Dim xyz(2) As Double
        Dim currentXyz As IEnumerator
        Dim lngIndex As Integer


        ' NEW FEB 18, 2005
        'preserve what i had in r for later
        m_DrawGridXYZ_Start(r, False, blnDraw)

        'loop thru each arraylist
        For intSeries As Integer = 0 To UBound(m_arrSeries)

            'get the enumerator for this arraylist
            'initialize the enumerator to the first element in the arraylist
            currentXyz = m_arrSeries(intSeries).GetEnumerator

            ' The index restarts for every series, so a line never joins the last point of one
            ' series to the first point of the next.
            lngIndex = 0

            'increment the enumerator, exit if no more data
            Do While currentXyz.MoveNext

                Try

                    If IsArray(currentXyz.Current) = False Then
                        Exit Sub
                    End If


                    'transform the data from enumerator to screen for drawing later
                    xyz(0) = m_XAxisStart + m_XAxisDirection * (CDbl(currentXyz.Current(0)) - m_dblSeriesMinX) / (m_dblSeriesRangeX) * r.Width
                    xyz(1) = m_YAxisStart + m_YAxisDirection * ((CDbl(currentXyz.Current(1)) - m_dblSeriesMinY) / (m_dblSeriesRangeY) * r.Height)
                    xyz(2) = m_ZAxisStart + m_ZAxisDirection * ((CDbl(currentXyz.Current(2)) - m_dblSeriesMinZ) / (m_dblSeriesRangeZ) * r.Width)

                    pt = m_transformToXY(r, xyz(2), xyz(1), xyz(0))

                    If blnDraw Then

                        'non-first pass
                        If lngIndex > 0 Then

                            _g.DrawLine(SeriesLineStyle(intSeries), ptLast.X, ptLast.Y, pt.X, pt.Y)

                        End If

                        If m_blnShowValues Or m_blnHotSpots Then
                            m_vcc.AddCaption(New ValueCaption(intSeries, lngIndex, pt.X, pt.Y - 15, CDbl(currentXyz.Current(0)).ToString(m_strValuesFormat) & ":" & _
                                                CDbl(currentXyz.Current(1)).ToString(m_strValuesFormat) & ":" & CDbl(currentXyz.Current(2)).ToString(m_strValuesFormat), 0, pt.X, pt.Y, 0.0F, 0.0F))
                        End If

                        ' A point that throws never reaches this line, so the next segment runs
                        ' from the last good point and bridges the gap.
                        ptLast = pt

                    End If

                    lngIndex += 1

                Catch ex As Exception
                    'if a problem, just skip to the next point
                End Try

            Loop

        Next

        m_DrawGridXYZ_End(r, blnDraw, False)


    End Sub

    ''' <summary>
    ''' Draw or do not draw (just calculate things) the core data, treated as a xyz mesh
    ''' </summary>
    ''' <param name="r">The rectangle to graph in</param>
    ''' <param name="blnDraw">True to draw values, false to just calculate relative maxes</param>
    ''' <remarks></remarks>
    Private Sub m_DrawOrNotXYZMesh(ByVal r As Rectangle, ByVal blnDraw As Boolean)

        m_DrawGridXYZ_Start(r, False, blnDraw)

        ' Each pass pairs series indexSeries with indexSeries + 1, so the outer loop stops one
        ' short. A single series draws nothing.
        Dim intMaxX As Integer = UBound(m_arrDblSeries)

        Dim pt1, pt2, pt3, pt4 As PointF
        Dim xyz1(2), xyz2(2), xyz3(2), xyz4(2) As Double

        Dim intIndex As Integer = -1

        For indexSeries As Integer = 0 To intMaxX - 1

            For indexX As Integer = 0 To UBound(m_arrDblSeries(indexSeries))

                ' The column range comes from the lower series. If the upper series is shorter,
                ' the index throws and that column is skipped.
                Try
                    intIndex += 1

                    'transform the data from enumerator to screen for drawing later
                    xyz1(0) = m_arrDblSeries(indexSeries)(indexX)(0)
                    xyz1(1) = m_arrDblSeries(indexSeries)(indexX)(1)
                    xyz1(2) = m_arrDblSeries(indexSeries)(indexX)(2)

                    xyz3(0) = m_arrDblSeries(indexSeries + 1)(indexX)(0)
                    xyz3(1) = m_arrDblSeries(indexSeries + 1)(indexX)(1)
                    xyz3(2) = m_arrDblSeries(indexSeries + 1)(indexX)(2)


                    xyz2(0) = m_XAxisStart + m_XAxisDirection * (xyz1(0) - m_dblSeriesMinX) / (m_dblSeriesRangeX) * r.Width
                    xyz2(1) = m_YAxisStart + m_YAxisDirection * ((xyz1(1) - m_dblSeriesMinY) / (m_dblSeriesRangeY) * r.Height)
                    xyz2(2) = m_ZAxisStart + m_ZAxisDirection * ((xyz1(2) - m_dblSeriesMinZ) / (m_dblSeriesRangeZ) * r.Width)

                    pt1 = m_transformToXY(r, xyz2(2), xyz2(1), xyz2(0))

                    xyz4(0) = m_XAxisStart + m_XAxisDirection * (xyz3(0) - m_dblSeriesMinX) / (m_dblSeriesRangeX) * r.Width
                    xyz4(1) = m_YAxisStart + m_YAxisDirection * ((xyz3(1) - m_dblSeriesMinY) / (m_dblSeriesRangeY) * r.Height)
                    xyz4(2) = m_ZAxisStart + m_ZAxisDirection * ((xyz3(2) - m_dblSeriesMinZ) / (m_dblSeriesRangeZ) * r.Width)

                    pt2 = m_transformToXY(r, xyz4(2), xyz4(1), xyz4(0))

                    If blnDraw Then

                        'non-first pass
                        If indexX > 0 Then

                            'draw the sides of the quad
                            If indexX = 1 Then
                                ' pt3 and pt4 are the previous column's lower and upper points.
                                ' The left edge of the first quad in a row is drawn only once, at
                                ' indexX = 1.
                                _g.DrawLine(SeriesLineStyle(indexSeries), pt3.X, pt3.Y, pt4.X, pt4.Y)
                            End If
                            ' The upper edge is drawn first, then the right side. The left side of
                            ' each later quad is the previous quad's right side.
                            _g.DrawLine(SeriesLineStyle(indexSeries), pt4.X, pt4.Y, pt2.X, pt2.Y)
                            _g.DrawLine(SeriesLineStyle(indexSeries), pt2.X, pt2.Y, pt1.X, pt1.Y)

                            'the first series also draws its own edge
                            If indexSeries = 0 Then

                                ' Only series 0 draws its lower edge. Every later row's lower edge
                                ' is the upper edge already drawn by the row below it.
                                _g.DrawLine(SeriesLineStyle(indexSeries), pt1.X, pt1.Y, pt3.X, pt3.Y)

                            End If

                        End If

                        If m_blnShowValues Or m_blnHotSpots Then
                            m_vcc.AddCaption(New ValueCaption(indexSeries, indexX, pt1.X, pt1.Y - 15, _
                                GetXYZFormattedValueCaption(intIndex, xyz1(0), xyz1(1), xyz1(2)), 0, pt1.X, pt1.Y, 0.0F, 0.0F))
                            ' The last pair also captions the upper series, so the top series gets
                            ' captions even though it is never the lower series of a pass.
                            If indexSeries = intMaxX - 1 Then
                                intIndex += 1
                                m_vcc.AddCaption(New ValueCaption(indexSeries + 1, indexX, pt2.X, pt2.Y - 15, _
                                    GetXYZFormattedValueCaption(intIndex, xyz3(0), xyz3(1), xyz3(2)), 0, pt2.X, pt2.Y, 0.0F, 0.0F))
                            End If
                        End If


                        ' Points are carried forward only when drawing, because nothing reads them
                        ' otherwise.
                        pt3 = pt1
                        pt4 = pt2

                    End If

                Catch ex As Exception
                    'if a problem, just skip to the next point
                End Try

            Next

        Next

        m_DrawGridXYZ_End(r, blnDraw, False)

    End Sub


    Private Function Clamp(ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As Integer
        If value < min Then Return min
        If value > max Then Return max
        Return value
    End Function

    Private Function Clamp(ByVal value As Double, ByVal min As Double, ByVal max As Double) As Double
        If value < min Then Return min
        If value > max Then Return max
        Return value
    End Function

    Private Function Clamp255(ByVal value As Integer) As Integer
        Return Clamp(value, 0, 255)
    End Function

    ''' <summary>
    ''' An empty or Nothing array gives Double.MinValue, not a data value. Any lower bound is
    ''' accepted.
    ''' </summary>
    Private Function MinArray(ByVal values() As Double) As Double
        If values Is Nothing OrElse values.Length = 0 Then
            Return Double.MinValue
        End If
        Dim mindex, maxdex As Integer
        mindex = values.GetLowerBound(0)
        maxdex = values.GetUpperBound(0)
        Dim min As Double = values(mindex)
        For i As Integer = mindex To maxdex
            If values(i) < min Then
                min = values(i)
            End If
        Next
        Return min
    End Function

    ''' <summary>
    ''' An empty or Nothing array gives Double.MaxValue, the mirror of MinArray.
    ''' </summary>
    Private Function MaxArray(ByVal values() As Double) As Double
        If values Is Nothing OrElse values.Length = 0 Then
            Return Double.MaxValue
        End If
        Dim mindex, maxdex As Integer
        mindex = values.GetLowerBound(0)
        maxdex = values.GetUpperBound(0)
        Dim max As Double = values(mindex)
        For i As Integer = mindex To maxdex
            If values(i) > max Then
                max = values(i)
            End If
        Next
        Return max
    End Function

    ''' <summary>
    ''' Maps a normalised height, expected in the range 0 to 1, to a colour according to
    ''' m_SurfaceGradientType. List mode writes the two stops it blended back into bc and tc through
    ''' ByRef; the other modes only read them.
    ''' </summary>
    Private Function GetColorForSurfaceValue01(ByVal value As Double, ByRef bc As Color, ByRef tc As Color, ByRef hsb_tc As HsbColorUtil, ByRef hsb_bc As HsbColorUtil) As Color
        '0 <= value <= 1
        Dim scaled_index, next_scaled_index As Integer
        Dim value_step, remainder As Double
        Dim tr, tg, tb, tt As Integer
        Dim result As Color
        If Me.m_SurfaceGradientType = SURFACE_GRADIENT_TYPE.LIST_OF_COLORS_LINEAR_GRADIENT And Me.m_arrSurfaceGradientColors.Count > 0 Then
            'evenly spaced colors
            scaled_index = CInt(Math.Floor(value * m_arrSurfaceGradientColors.Count))
            ' With n colours, band k covers values from k/n to (k+1)/n. For example, with 4
            ' colours and value = 0.6, the band index is floor(2.4) = 2, blending toward colour 3.
            ' A value of 1 gives 4, which is clamped here to 3.
            If scaled_index > m_arrSurfaceGradientColors.Count - 1 Then
                scaled_index = m_arrSurfaceGradientColors.Count - 1
            End If
            If scaled_index < 0 Then
                scaled_index = 0
            End If
            next_scaled_index = scaled_index + 1
            If next_scaled_index > m_arrSurfaceGradientColors.Count - 1 Then
                next_scaled_index = m_arrSurfaceGradientColors.Count - 1
            End If
            ' At the last band, both stops are the same colour, so the result is that colour
            ' unchanged.
            bc = m_arrSurfaceGradientColors(scaled_index)
            tc = m_arrSurfaceGradientColors(next_scaled_index)
            ' The remainder is the position within the band. In the example, (0.6 - 2 * 0.25) /
            ' 0.25 = 0.4, so the colour is 40% of the way from colour 2 to colour 3.
            value_step = 1.0F / m_arrSurfaceGradientColors.Count
            remainder = (value - scaled_index * value_step) / value_step
            If remainder < 0 Then
                remainder = 0
            Else
                If remainder > 1 Then
                    remainder = 1
                End If
            End If
            tr = CInt(remainder * tc.R - remainder * bc.R + bc.R)
            tg = CInt(remainder * tc.G - remainder * bc.G + bc.G)
            tb = CInt(remainder * tc.B - remainder * bc.B + bc.B)
            ' Alpha is the sum of both stops' alphas before clamping. For example, 100 and 100
            ' give 200, while 200 and 200 give 255.
            tt = CInt(bc.A) + tc.A
            result = Color.FromArgb(Clamp255(tt), Clamp255(tr), Clamp255(tg), Clamp255(tb))
        Else
            If Me.m_SurfaceGradientType = SURFACE_GRADIENT_TYPE.TWO_COLORS_HUE_GRADIENT Then
                Dim h, l, s As Double
                ' Hue is interpolated linearly, not around the colour wheel. From 300 to 60, the
                ' midpoint is 180, not 0.
                h = value * (hsb_tc.Hue - hsb_bc.Hue) + hsb_bc.Hue
                l = value * (hsb_tc.Luminance - hsb_bc.Luminance) + hsb_bc.Luminance
                s = value * (hsb_tc.Saturation - hsb_bc.Saturation) + hsb_bc.Saturation
                ' Hue is kept within 0 to 360, while luminance and saturation are kept within 0 to
                ' 1.
                h = Clamp(h, 0, 360)
                l = Clamp(l, 0, 1)
                s = Clamp(s, 0, 1)
                Dim hsb As HsbColorUtil
                hsb = New HsbColorUtil(h, l, s)
                result = hsb.Color
            Else
                'SURFACE_GRADIENT_TYPE.TWO_COLORS_LINEAR_GRADIENT
                'default to one color
                If value < m_SurfaceBrushMinBrightness Then
                    value = m_SurfaceBrushMinBrightness
                End If
                If value > m_SurfaceBrushMaxBrightness Then
                    value = m_SurfaceBrushMaxBrightness
                End If
                ' The value was first held between the minimum and maximum brightness. For
                ' example, with bounds of 0.2 and 0.8, every height below 20% gets the same colour
                ' as 0.2.
                tr = CInt(value * (CInt(tc.R) - CInt(bc.R)) + bc.R)
                tg = CInt(value * (CInt(tc.G) - CInt(bc.G)) + bc.G)
                tb = CInt(value * (CInt(tc.B) - CInt(bc.B)) + bc.B)
                tt = CInt(value * (CInt(tc.A) - CInt(bc.A)) + bc.A)
                result = Color.FromArgb(Clamp255(tt), Clamp255(tr), Clamp255(tg), Clamp255(tb))
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Fills only the bounds that the current mode uses. If the brush is not the type the mode
    ''' expects, bc, tc and trans keep whatever the caller passed in.
    ''' </summary>
    Private Sub GetBoundColorsForSurface(ByRef bc As Color, ByRef tc As Color, ByRef hsb_bc As HsbColorUtil, ByRef hsb_tc As HsbColorUtil, ByRef trans As Integer)
        Select Case m_SurfaceGradientType
            Case SURFACE_GRADIENT_TYPE.ONE_COLOR
                ' The single colour becomes a range from its darker shade at the bottom to its
                ' lighter shade at the top.
                If TypeOf m_SurfaceBrushStyle Is SolidBrush Then
                    With CType(m_SurfaceBrushStyle, SolidBrush)
                        tc = ControlPaint.Light(.Color)
                        bc = ControlPaint.Dark(.Color)
                        trans = .Color.A
                    End With
                End If
            Case SURFACE_GRADIENT_TYPE.TWO_COLORS_LINEAR_GRADIENT
                If TypeOf m_SurfaceBrushStyle Is LinearGradientBrush Then
                    With CType(m_SurfaceBrushStyle, LinearGradientBrush)
                        ' The first gradient stop is the bottom colour and the second is the top
                        ' colour.
                        bc = .LinearColors(0)
                        tc = .LinearColors(1)
                        trans = bc.A
                    End With
                End If
            Case SURFACE_GRADIENT_TYPE.TWO_COLORS_HUE_GRADIENT
                hsb_bc = m_SurfaceGradientHueStart
                hsb_tc = m_SurfaceGradientHueEnd
        End Select
    End Sub

    ''' <summary>
    ''' Draw or do not draw (just calculate things) the core data, treated as 2d or 3d surfaces
    ''' Will plot either the last data series or the current value (if enabled)
    ''' </summary>
    ''' <param name="r">The rectangle to graph in</param>
    '''<remarks></remarks>
    Private Sub m_DrawXYZSurfaceQuads(ByVal r As Rectangle)
        ' With no X points there are no quads to build.
        If m_lngNumX = 0 Then Exit Sub

        'this initializes r
        m_DrawGridXYZ_Start(r, False, False)
        m_DrawGridXYZ_Start(r, False, True)

        '------------------------------------------------------------
        'stage one, get the data for later processing
        '------------------------------------------------------------

        'from Y value, to determine quad fill color
        Dim ZOnNorm, ZOnNormLast, fLast As Double
        Dim bc, tc As Color
        Dim hsb_tc, hsb_bc As HsbColorUtil
        Dim to_bc As Integer
        hsb_tc = Nothing
        hsb_bc = Nothing
        to_bc = 0
        Dim i As Integer = UBound(m_arrDblSeries)
        Dim intSeries As Integer
        Dim intX As Integer
        Dim pt, ptAbove, ptLast, ptAboveLast As PointF
        Dim bl_p As Pen
        Dim vec, vecAbove, vecLast, vecAboveLast As vector
        vec = Nothing
        vecAbove = Nothing
        vecLast = Nothing
        vecAboveLast = Nothing
        Dim quads() As quad
        Dim maxVertCount, currVertCount As Integer
        Dim intIndex As Integer
        Dim bl As Color

        ' The bounds are read once, before the loop, and are shared by every quad.
        GetBoundColorsForSurface(bc, tc, hsb_bc, hsb_tc, to_bc)

        ' ---------------------------------------------------
        'to handle multiple series
        currVertCount = -1
        ' Reserves room for (number of series) * m_lngNumX quads. For example, 3 series of 10
        ' points give 30 slots, while at most 2 * 9 = 18 are built. Only the slots up to
        ' currVertCount are ever filled.
        maxVertCount = CInt((i + 1) * m_lngNumX - 1)
        ReDim quads(maxVertCount)
        ' ---------------------------------------------------

        intIndex = -1

        'make an array of points to transform and bond points between current series and next series
        ' --- new march 30, 2006 ----
        Dim ptAboveLast_all(UBound(m_arrDblSeries(0)) * 2) As PointF
        ' Holds UBound * 2 + 1 entries, taken from series 0. For example, 10 points give 19 slots.
        ' A longer row throws, and the outer Catch keeps the quads built so far.
        Dim vecAboveLast_all(UBound(m_arrDblSeries(0)) * 2) As vector
        ' ---------------------------

        'the 2d array is treated as a series of quads
        '(series1[x] to series1[x+1] to series2[x+1] to series2[x])
        'the quads are then sorted and drawn in z order.  Also works for (x,y,z) mesh
        Dim f, f2, xNext, yNext, zNext, x1, y1, z1 As Double
        Dim x, y, z As Double
        Try
            ' The last series appears only as the upper row of the pass before it.
            For intSeries = 0 To i - 1
                'loop thru each array
                For intX = 0 To UBound(m_arrDblSeries(intSeries))
                    'first pass
                    'bottom line
                    If intX = 0 Then ZOnNormLast = Double.MinValue

                    intIndex += 1

                    x1 = m_arrDblSeries(intSeries)(intX)(0)
                    y1 = m_arrDblSeries(intSeries)(intX)(1)
                    z1 = m_arrDblSeries(intSeries)(intX)(2)

                    'transform the data from enumerator to screen for drawing later
                    'got to do all this so when we process the second line of quads
                    'it will have to use the processed first line of quads here
                    'as the points must match
                    If intSeries > 0 Then
                        ' Later rows reuse the transformed upper row of the previous pass. This
                        ' makes neighbouring quad rows share exactly the same corner points,
                        ' leaving no seam.
                        pt = ptAboveLast_all(intX)
                        vec = vecAboveLast_all(intX)
                    Else
                        x = m_XAxisStart + m_XAxisDirection * (x1 - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width
                        y = m_YAxisStart + m_YAxisDirection * (y1 - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height
                        z = m_ZAxisStart + m_ZAxisDirection * (z1 - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width
                        pt = m_transformToXY(r, z, y, x)
                        vec = m_transformVector(z, y, x)
                    End If

                    'top line, should affect next bottom line, except when intSeries = 0 for intX = 0

                    xNext = m_arrDblSeries(intSeries + 1)(intX)(0)
                    yNext = m_arrDblSeries(intSeries + 1)(intX)(1)
                    zNext = m_arrDblSeries(intSeries + 1)(intX)(2)
                    x = m_XAxisStart + m_XAxisDirection * (xNext - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width
                    y = m_YAxisStart + m_YAxisDirection * (yNext - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height
                    z = m_ZAxisStart + m_ZAxisDirection * (zNext - m_dblSeriesMinZ) / m_dblSeriesRangeZ * r.Width
                    ptAbove = m_transformToXY(r, z, y, x)
                    vecAbove = m_transformVector(z, y, x)

                    ' This row is stored here so the next series can use it as its lower row.
                    ptAboveLast_all(intX) = ptAbove
                    vecAboveLast_all(intX) = vecAbove

                    ' ----------------------------------------------

                    f2 = (y1 - m_dblSeriesMinY) / m_dblSeriesRangeY
                    ' f2 and f are the lower and upper heights normalised over the Y range. For
                    ' example, with a min of 10, a range of 40 and y = 30, the value is 0.5.
                    f = (yNext - m_dblSeriesMinY) / m_dblSeriesRangeY

                    'what is the avg color value for this face?
                    If ZOnNormLast <> Double.MinValue Then
                        ZOnNorm = (f2 + f + ZOnNormLast + fLast) / 4.0F
                    Else
                        ZOnNorm = (f2 + f) / 2.0F
                    End If

                    'save this pass for the next one
                    ZOnNormLast = f2
                    fLast = f

                    If intX > 0 Then

                        'don't compute a fill color if wire only
                        If Not (m_SurfaceWireOnly) Then
                            ' In wire-only mode, bl is not updated. The quad colour is not read
                            ' when drawing wires.
                            bl = GetColorForSurfaceValue01(ZOnNorm, bc, tc, hsb_tc, hsb_bc)
                        End If
                        'the quad that we build has to match the adjacency
                        'of the points kept from the previous pass
                        currVertCount = CInt(currVertCount + 1)
                        ' The corners run around the quad: previous top, current top, current
                        ' bottom, previous bottom. Any other order would give a self-crossing
                        ' polygon.
                        quads(currVertCount) = New quad
                        With quads(currVertCount)
                            .p0 = ptAboveLast
                            .p1 = ptAbove
                            .p2 = pt
                            .p3 = ptLast
                            ' Depth is the mean of the four corners' transformed z values, and it
                            ' is what the sort compares.
                            .z = (vecLast.z + vec.z + vecAboveLast.z + vecAbove.z) / 4.0F
                            .color = bl
                            .vc = New ValueCaption(intSeries, intX, pt.X, pt.Y - 15, _
                                    GetXYZFormattedValueCaption(intIndex, x1, y1, z1), y1, pt.X, pt.Y, 0.0F, 0.0F)
                            ' The caption depth lets m_vcc.SortByZ order captions the same way as
                            ' the faces.
                            .vc.z = vec.z
                        End With

                        'stick the values of the top line on as well
                        If intSeries = i - 1 Then
                            intIndex += 1
                            Dim vc As ValueCaption = New ValueCaption(intSeries + 1, intX, ptAbove.X, ptAbove.Y - 15, _
                                    GetXYZFormattedValueCaption(intIndex, xNext, yNext, zNext), yNext, ptAbove.X, ptAbove.Y, 0.0F, 0.0F)
                            vc.z = vec.z
                            m_vcc.AddCaption(vc)
                        End If
                    Else
                        'for the first line, add everything to the value caption queue
                        m_vcc.AddCaption(New ValueCaption(intSeries, intX, pt.X, pt.Y - 15, _
                                                        GetXYZFormattedValueCaption(intIndex, x1, y1, z1), y1, pt.X, pt.Y, 0.0F, 0.0F))
                        ' Captions for column 0 and for the top row are queued here regardless of
                        ' m_blnShowValues and m_blnHotSpots. Quad captions are queued only while
                        ' drawing, and only when one of those is set.
                        If intSeries = i - 1 Then
                            intIndex += 1
                            Dim vc As ValueCaption = New ValueCaption(intSeries + 1, intX, ptAbove.X, ptAbove.Y - 15, _
                                                    GetXYZFormattedValueCaption(intIndex, xNext, yNext, zNext), yNext, ptAbove.X, ptAbove.Y, 0.0F, 0.0F)
                            vc.z = vec.z
                            m_vcc.AddCaption(vc)
                        End If
                    End If
                    'keep this pass's points for the next quad
                    ptLast = pt
                    ptAboveLast = ptAbove
                    vecLast = vec
                    vecAboveLast = vecAbove
                Next
            Next
        Catch ex As Exception
            'if a problem, draw what we have so far
        End Try

        ' SORT
        'sort the list of quads by z value
        Dim sqcc As SurfaceQuadComparerClass
        sqcc = New SurfaceQuadComparerClass
        ' Only the built quads are sorted. When none were built, currVertCount is -1 and the
        ' length is 0. Later quads paint over earlier ones, so this order sets what stays visible.
        Array.Sort(quads, 0, currVertCount + 1, sqcc)

        Dim blDrawLines As Boolean
        bl_p = SeriesLineStyle(0)
        ' Outlines use series 0's pen, and a transparent pen turns them off. Color equality
        ' compares more than the ARGB value, so a pen made with FromArgb(0, 255, 255, 255) still
        ' counts as visible.
        blDrawLines = (bl_p.Color <> Color.Transparent)

        ' ======================================================================
        ' create brush for filling polygon (before loop)
        Dim sb_surface As SolidBrush = New SolidBrush(Color.Black)
        If m_SurfaceWireOnly Then
            ' Draw lines in wire mode.
            ' Use GraphicsPath in order to draw disjoint line segments.
            Dim dgp As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
            ' ======================================================================

            ' cycle thru quads in sorted order
            For intX = 0 To currVertCount
                With quads(intX)

                    ' Every quad built above has a caption, so this only passes over empty slots.
                    If Not (.vc Is Nothing) Then
                        ' only process actual quads
                        Dim pts(3) As PointF
                        pts(0) = quads(intX).p0
                        pts(1) = quads(intX).p1
                        pts(2) = quads(intX).p2
                        pts(3) = quads(intX).p3
                        Dim path_seg() As PointF = pts

                        ' -------------------------------------
                        'check for transparent line
                        If blDrawLines Then
                            ' Don't close the path.
                            dgp.StartFigure()
                            ' StartFigure keeps each quad as its own figure, so consecutive
                            ' outlines are not joined by a stray segment.
                            dgp.AddPolygon(path_seg)
                        End If

                        ' -------------------------------------
                        If m_blnShowValues Or m_blnHotSpots Then
                            m_vcc.AddCaption(.vc)
                        End If
                    End If
                End With
            Next

            If (dgp.PointCount > 0) Then
                ' All wire outlines go out in a single DrawPath call. There is no fill, so draw
                ' order does not hide any lines.
                _g.DrawPath(bl_p, dgp)

            End If

        Else
            ' Draw filled shapes.
            ' ======================================================================

            ' cycle thru quads in sorted order
            For intX = 0 To currVertCount
                With quads(intX)

                    If Not (.vc Is Nothing) Then
                        ' only process actual quads
                        Dim pts(3) As PointF
                        pts(0) = quads(intX).p0
                        pts(1) = quads(intX).p1
                        pts(2) = quads(intX).p2
                        pts(3) = quads(intX).p3
                        Dim path_seg() As PointF = pts

                        ' -------------------------------------
                        sb_surface.Color = quads(intX).color
                        ' Each polygon is filled before it is outlined, so the next quad in sorted
                        ' order can cover both.
                        _g.FillPolygon(sb_surface, path_seg)
                        If blDrawLines Then
                            'check for transparent line
                            _g.DrawPolygon(bl_p, path_seg)
                        End If

                        ' -------------------------------------
                        If m_blnShowValues Or m_blnHotSpots Then
                            m_vcc.AddCaption(.vc)
                        End If
                    End If
                End With
            Next

        End If

        ' Captions are sorted by depth after all of them are queued, both here and during the
        ' pass.
        m_vcc.SortByZ()

        m_DrawGridXYZ_End(r, True, False)
    End Sub

#End Region

End Class
