' Prepares the numeric bounds the graph needs before drawing, from series whose points are
' indexable X, Y and optional Z values. Each of the two routines scans the points in m_arrSeries
' and records per-axis minimum and maximum values and per-series sums of absolute values. Each
' axis scale mode then replaces or widens those bounds, and a nonzero range and a middle offset
' are derived for each axis. The XYZ routine first copies the source into a rectangular Double
' array, m_arrDblSeries, and caches its results behind m_blnComputedDoublesValid, while the 2D
' routine recomputes on every call. Both swallow any exception, leaving the fields as far as they
' got.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

#End Region

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable


#Region " M PROPERTIES "

#Region "computed sums"
#End Region
#End Region

#Region " METHODS "


#Region " Preparing arrays: general variables computing + ComputedSeries generation "

#Region " Multi X,Y values "

    ''' <summary>
    ''' Fills the X and Y extremes, per-series absolute sums, ranges and middle offsets from
    ''' m_arrSeries, plus Z extremes when points carry a third value. Points are read late-bound, so
    ''' each objValue must support (0) and (1) indexing with numeric content.
    ''' </summary>
    <Description("Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")>
    Private Sub m_DoCalcMulti2d()
        Dim objValue As Object, i1 As Integer
        Try
            ReDim m_arrSeriesAcum(UBound(Me.m_arrSeries))
            ' Only the first point of the first series is tested. If it is not numeric the method
            ' leaves before any bound is touched, so the earlier bounds stay, although
            ' m_arrSeriesAcum has already been reallocated.
            If Not IsNumeric(Me.m_arrSeries(0)(0)(0)) Then Exit Sub
            ' Seeding min and max from a real point rather than from zero keeps an all-positive
            ' series from reporting a minimum of 0 here.
            Me.m_dblSeriesMaxX = Me.m_arrSeries(0)(0)(0)
            Me.m_dblSeriesMinX = Me.m_arrSeries(0)(0)(0)

            Me.m_dblSeriesMaxY = Me.m_arrSeries(0)(0)(1)
            Me.m_dblSeriesMinY = Me.m_arrSeries(0)(0)(1)


            ' ReDim without Preserve zeroes the per-series sums, so repeated calls do not
            ' accumulate.
            ReDim m_dblSeriesRangeSumX(UBound(Me.m_arrSeries))
            ReDim m_dblSeriesRangeSumY(UBound(Me.m_arrSeries))
            For i1 = 0 To UBound(Me.m_arrSeries)
                For Each objValue In Me.m_arrSeries(i1)
                    If objValue(0) > Me.m_dblSeriesMaxX Then Me.m_dblSeriesMaxX = objValue(0)
                    If objValue(0) < Me.m_dblSeriesMinX Then Me.m_dblSeriesMinX = objValue(0)
                    ' Absolute values are summed, so a series with X values -2 and 3 gets a sum of
                    ' 5, not 1.
                    Me.m_dblSeriesRangeSumX(i1) += Math.Abs(objValue(0))

                    If objValue(1) > Me.m_dblSeriesMaxY Then Me.m_dblSeriesMaxY = objValue(1)
                    If objValue(1) < Me.m_dblSeriesMinY Then Me.m_dblSeriesMinY = objValue(1)
                    Me.m_dblSeriesRangeSumY(i1) += Math.Abs(objValue(1))
                Next
            Next

            ' Scale modes are applied after the data scan. FIXED discards the data bounds for the
            ' configured limits. AUTOMATIC_MIN_ZERO pins the minimum to 0 and keeps the data
            ' maximum. CUSTOM_INTERVALS can only widen the bounds, because of Math.Min and
            ' Math.Max. Any other mode keeps the data bounds.
            If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinY = m_YAxisScaleMinimum
                m_dblSeriesMaxY = m_YAxisScaleMaximum
            ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                m_dblSeriesMinY = 0.0
                m_dblSeriesMaxY = m_dblSeriesMaxY
            ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                m_dblSeriesMinY = Math.Min(m_dblSeriesMinY, MinArray(Me.m_YAxisValues))
                m_dblSeriesMaxY = Math.Max(m_dblSeriesMaxY, MaxArray(Me.m_YAxisValues))
            End If

            If m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinX = m_XAxisScaleMinimumNumeric
                m_dblSeriesMaxX = m_XAxisScaleMaximumNumeric
            ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                m_dblSeriesMinX = 0.0
                m_dblSeriesMaxX = m_dblSeriesMaxX
            ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                m_dblSeriesMinX = Math.Min(m_dblSeriesMinX, MinArray(Me.m_XAxisValues))
                m_dblSeriesMaxX = Math.Max(m_dblSeriesMaxX, MaxArray(Me.m_XAxisValues))
            End If

            ' A zero range, as when every X is 4, is replaced by 1 so the range stays nonzero for
            ' later use.
            m_dblSeriesRangeX = Math.Abs(m_dblSeriesMaxX - m_dblSeriesMinX)
            If m_dblSeriesRangeX = 0 Then m_dblSeriesRangeX = 1
            ' The middle offset is 0 when both bounds are nonzero with the same sign; otherwise it
            ' is the distance from the minimum to zero. Example: min -3 and max 7 give product -21
            ' and middle 3; min 2 and max 10 give product 20 and middle 0; min 0 gives middle 0.
            If m_dblSeriesMaxX * m_dblSeriesMinX > 0 Then
                m_dblSeriesMiddleX = 0
            Else
                m_dblSeriesMiddleX = Math.Abs(m_dblSeriesMinX)
            End If

            m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY)
            If m_dblSeriesRangeY = 0 Then m_dblSeriesRangeY = 1
            If m_dblSeriesMaxY * m_dblSeriesMinY > 0 Then
                m_dblSeriesMiddleY = 0
            Else
                m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)
            End If

            ' Z is processed only when the first point has a third element, and every point is
            ' then indexed at (2). Unlike X and Y, the Z bounds here are not adjusted by any scale
            ' mode.
            If UBound(Me.m_arrSeries(0)(0)) >= 2 Then
                Me.m_dblSeriesMaxZ = Me.m_arrSeries(0)(0)(2)
                Me.m_dblSeriesMinZ = Me.m_arrSeries(0)(0)(2)
                For i1 = 0 To UBound(Me.m_arrSeries)
                    For Each objValue In Me.m_arrSeries(i1)
                        If objValue(2) > Me.m_dblSeriesMaxZ Then Me.m_dblSeriesMaxZ = objValue(2)
                        If objValue(2) < Me.m_dblSeriesMinZ Then Me.m_dblSeriesMinZ = objValue(2)
                    Next
                Next
                m_dblSeriesRangeZ = Math.Abs(m_dblSeriesMaxZ - m_dblSeriesMinZ)
                If m_dblSeriesRangeZ = 0 Then m_dblSeriesRangeZ = 1
                If m_dblSeriesMaxZ * m_dblSeriesMinZ > 0 Then
                    m_dblSeriesMiddleZ = 0
                Else
                    m_dblSeriesMiddleZ = Math.Abs(m_dblSeriesMinZ)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Multi X,Y,Z values "

    ''' <summary>
    ''' Builds a cached rectangular Double copy of m_arrSeries and derives X, Y and Z bounds,
    ''' per-series sums, ranges and middle offsets from that copy.
    ''' </summary>
    <Description("Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")>
    Private Sub m_DoCalcMultiXYZ()

        ' The whole computation is skipped while the results are marked valid. The flag is set
        ' only at the very end, so a run that throws is retried on the next call.
        If m_blnComputedDoublesValid Then Return

        ' Cleared on every recompute, including one that then exits at the numeric check.
        m_valuesFormattedDict.Clear()

        Dim noSeries As Integer
        Dim noPointsInSeries As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim iSrc As Integer
        Try
            ReDim m_arrSeriesAcum(UBound(Me.m_arrSeries))
            If Not IsNumeric(Me.m_arrSeries(0)(0)(0)) Then Exit Sub

            ' Empty series are counted out and get no row in m_arrDblSeries.
            noSeries = 0
            For i1 = 0 To UBound(Me.m_arrSeries)
                If Me.m_arrSeries(i1).Count > 0 Then noSeries += 1
            Next
            ' The point count comes from the first source series only. Shorter series are padded
            ' with (0, 0, 0) points below, and longer ones are cut to this length. The numeric
            ' check above already needs the first series to have a point.
            noPointsInSeries = Me.m_arrSeries(0).Count

            ReDim m_arrDblSeries(noSeries - 1)
            iSrc = -1
            ' iSrc walks the source index forward past empty series, so row i1 maps to the i1-th
            ' non-empty source series. Example: source counts 5, 0, 5 give rows 0 and 1, taken
            ' from sources 0 and 2.
            For i1 = 0 To noSeries - 1
                Do
                    iSrc += 1
                Loop While Me.m_arrSeries(iSrc).Count = 0
                ReDim m_arrDblSeries(i1)(noPointsInSeries - 1)

                Dim x As Double
                Dim y As Double
                Dim z As Double

                For i2 = 0 To noPointsInSeries - 1
                    ' Each coordinate starts at 0. A missing point, or one that fails to convert,
                    ' keeps 0 for the coordinates not yet read, and the error is swallowed per
                    ' point so the copy continues.
                    x = 0 : y = 0 : z = 0
                    Try

                        If Me.m_arrSeries(iSrc) IsNot Nothing AndAlso Me.m_arrSeries(iSrc).Count > i2 Then
                            x = Me.m_arrSeries(iSrc)(i2)(0)
                            y = Me.m_arrSeries(iSrc)(i2)(1)
                            z = Me.m_arrSeries(iSrc)(i2)(2)
                        End If

                    Catch ex As Exception
                    End Try

                    ' Every row holds exactly noPointsInSeries triples, which the later loops rely
                    ' on.
                    m_arrDblSeries(i1)(i2) = {x, y, z}
                Next

            Next

            ' Counts of non-empty series and of points per series, kept for use outside this
            ' method.
            m_lngNumZ = noSeries
            m_lngNumX = noPointsInSeries

            ' Bounds are seeded from the first copied point, so padded zero points also take part
            ' in the min/max scan below.
            Me.m_dblSeriesMinX = m_arrDblSeries(0)(0)(0)
            Me.m_dblSeriesMaxX = Me.m_dblSeriesMinX

            Me.m_dblSeriesMinY = m_arrDblSeries(0)(0)(1)
            Me.m_dblSeriesMaxY = Me.m_dblSeriesMinY

            Me.m_dblSeriesMinZ = m_arrDblSeries(0)(0)(2)
            Me.m_dblSeriesMaxZ = Me.m_dblSeriesMinZ

            Dim valueX As Double
            Dim valueY As Double
            Dim valueZ As Double


            ' Sums are sized and indexed by source index, not row index, so an empty source series
            ' keeps a sum of 0 in its own slot. The same skip loop as above recovers iSrc for each
            ' row.
            ReDim m_dblSeriesRangeSumX(UBound(Me.m_arrSeries))
            ReDim m_dblSeriesRangeSumY(UBound(Me.m_arrSeries))
            ReDim m_dblSeriesRangeSumZ(UBound(Me.m_arrSeries))
            iSrc = -1
            For i1 = 0 To noSeries - 1
                Do
                    iSrc += 1
                Loop While Me.m_arrSeries(iSrc).Count = 0
                For i2 = 0 To noPointsInSeries - 1
                    valueX = m_arrDblSeries(i1)(i2)(0)
                    valueY = m_arrDblSeries(i1)(i2)(1)
                    valueZ = m_arrDblSeries(i1)(i2)(2)

                    If valueX > Me.m_dblSeriesMaxX Then Me.m_dblSeriesMaxX = valueX
                    If valueX < Me.m_dblSeriesMinX Then Me.m_dblSeriesMinX = valueX
                    Me.m_dblSeriesRangeSumX(iSrc) += Math.Abs(valueX)

                    If valueY > Me.m_dblSeriesMaxY Then Me.m_dblSeriesMaxY = valueY
                    If valueY < Me.m_dblSeriesMinY Then Me.m_dblSeriesMinY = valueY
                    Me.m_dblSeriesRangeSumY(iSrc) += Math.Abs(valueY)

                    If valueZ > Me.m_dblSeriesMaxZ Then Me.m_dblSeriesMaxZ = valueZ
                    If valueZ < Me.m_dblSeriesMinZ Then Me.m_dblSeriesMinZ = valueZ
                    Me.m_dblSeriesRangeSumZ(iSrc) += Math.Abs(valueZ)
                Next
            Next

            If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinY = m_YAxisScaleMinimum
                m_dblSeriesMaxY = m_YAxisScaleMaximum
            ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                m_dblSeriesMinY = 0.0
                m_dblSeriesMaxY = m_dblSeriesMaxY
            ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                m_dblSeriesMinY = Math.Min(m_dblSeriesMinY, MinArray(Me.m_YAxisValues))
                m_dblSeriesMaxY = Math.Max(m_dblSeriesMaxY, MaxArray(Me.m_YAxisValues))
            End If

            If m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinX = m_XAxisScaleMinimumNumeric
                m_dblSeriesMaxX = m_XAxisScaleMaximumNumeric
            ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                m_dblSeriesMinX = 0.0
                m_dblSeriesMaxX = m_dblSeriesMaxX
            ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                m_dblSeriesMinX = Math.Min(m_dblSeriesMinX, MinArray(Me.m_XAxisValues))
                m_dblSeriesMaxX = Math.Max(m_dblSeriesMaxX, MaxArray(Me.m_XAxisValues))
            End If

            ' Unlike the 2D routine, Z here also follows its own axis scale mode.
            If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
                m_dblSeriesMinZ = m_ZAxisScaleMinimumNumeric
                m_dblSeriesMaxZ = m_ZAxisScaleMaximumNumeric
            ElseIf m_ZAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
                m_dblSeriesMinZ = 0.0
                m_dblSeriesMaxZ = m_dblSeriesMaxZ
            ElseIf m_ZAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                m_dblSeriesMinZ = Math.Min(m_dblSeriesMinZ, MinArray(Me.m_ZAxisValues))
                m_dblSeriesMaxZ = Math.Max(m_dblSeriesMaxZ, MaxArray(Me.m_ZAxisValues))
            End If


            ' Same zero-range replacement and middle-offset rule as in m_DoCalcMulti2d, applied to
            ' all three axes.
            m_dblSeriesRangeX = Math.Abs(m_dblSeriesMaxX - m_dblSeriesMinX)
            If m_dblSeriesRangeX = 0 Then m_dblSeriesRangeX = 1
            If m_dblSeriesMaxX * m_dblSeriesMinX > 0 Then
                m_dblSeriesMiddleX = 0
            Else
                m_dblSeriesMiddleX = Math.Abs(m_dblSeriesMinX)
            End If

            m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY)
            If m_dblSeriesRangeY = 0 Then m_dblSeriesRangeY = 1
            If m_dblSeriesMaxY * m_dblSeriesMinY > 0 Then
                m_dblSeriesMiddleY = 0
            Else
                m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)
            End If

            m_dblSeriesRangeZ = Math.Abs(m_dblSeriesMaxZ - m_dblSeriesMinZ)
            If m_dblSeriesRangeZ = 0 Then m_dblSeriesRangeZ = 1
            If m_dblSeriesMaxZ * m_dblSeriesMinZ > 0 Then
                m_dblSeriesMiddleZ = 0
            Else
                m_dblSeriesMiddleZ = Math.Abs(m_dblSeriesMinZ)
            End If

            ' Reached only when no exception escaped the steps above.
            m_blnComputedDoublesValid = True

        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region


#End Region

End Class
