' Animates the chart's data growing from a baseline to its real values by rewriting the live
' series arrays frame by frame and redrawing after each frame. m_AnimateOne first snapshots every
' point of m_arrSeries into fresh lists, and also m_arrSeriesAcum for single-value 2D styles. It
' then steps a percentage from intStart to intEnd and writes interpolated values back into the
' live arrays. After each frame it reruns the extra calculation for bar-like styles, invalidates
' cached doubles, rebuilds, repaints and pumps messages. Rise scales all points together, while
' wave sweeps across point indexes from left to right. Afterwards the snapshot replaces the live
' arrays and one final rebuild runs.
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.ComponentModel.Design

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Data Members"
    ' Animation
    Private Sub m_AnimateOne(ByVal intStart As Double, ByVal intEnd As Double, ByVal style As STYLEANIMATION, ByVal intStep As Double)
        ' Cache
        Dim sngOldX As Double = m_sngSlantX
        Dim sngOldY As Double = m_sngSlantY
        m_caption = Nothing
        ' Stays True for the whole animation and is cleared only after the snapshot has been put
        ' back, so it marks the interval in which the series hold temporary values.
        m_blnAnimating = True
        ' One list per series, sized from the upper bounds of the live arrays; the accumulated
        ' lists are filled only for single-value 2D styles and stay empty otherwise.
        Dim arrNewSeries(UBound(m_arrSeries)) As Collections.ArrayList
        Dim arrNewSeriesAcum(UBound(m_arrSeriesAcum)) As Collections.ArrayList
        For i As Integer = 0 To UBound(m_arrSeries)
            arrNewSeries(i) = New Collections.ArrayList
            arrNewSeriesAcum(i) = New Collections.ArrayList

            ' Save old series
            For j As Integer = 0 To m_arrSeries(i).Count - 1
                ' Each point is copied into a new array with as many components as the style uses:
                ' two for high-low and XY, three for high-low-close, bubble, deviation spline and
                ' 3D, and four for candlestick. Gantt and date-time points keep their original
                ' objects, so dates are not converted to Double. Building new arrays keeps the
                ' snapshot from sharing element arrays with the live series that the frames
                ' overwrite.
                Select Case m_lngStyle
                    Case STYLE2D3D.STYLE2D_HIGHLOW, STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_LINE
                        arrNewSeries(i).Add(New Double() {CDbl(m_arrSeries(i)(j)(0)), CDbl(m_arrSeries(i)(j)(1))})
                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
                        arrNewSeries(i).Add(New Double() {CDbl(m_arrSeries(i)(j)(0)), CDbl(m_arrSeries(i)(j)(1)), CDbl(m_arrSeries(i)(j)(2))})
                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                        arrNewSeries(i).Add(New Double() {CDbl(m_arrSeries(i)(j)(0)), CDbl(m_arrSeries(i)(j)(1)), CDbl(m_arrSeries(i)(j)(2)), CDbl(m_arrSeries(i)(j)(3))})
                    Case STYLE2D3D.STYLE2D_GANTT
                        arrNewSeries(i).Add(New Object() {m_arrSeries(i)(j)(0), m_arrSeries(i)(j)(1), m_arrSeries(i)(j)(2)})
                    Case STYLE2D3D.STYLE2D_GAUGE
                        arrNewSeries(i).Add(m_arrSeries(i)(j))
                    Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                        arrNewSeries(i).Add(New Object() {m_arrSeries(i)(j)(0), m_arrSeries(i)(j)(1)})
                    Case Else
                        ' Styles numbered at or above STYLE3D_BAR carry three coordinates, while
                        ' the remaining 2D styles hold one value per point plus a matching
                        ' accumulated value.
                        If m_lngStyle >= STYLE2D3D.STYLE3D_BAR Then
                            arrNewSeries(i).Add(New Double() {CDbl(m_arrSeries(i)(j)(0)), CDbl(m_arrSeries(i)(j)(1)), CDbl(m_arrSeries(i)(j)(2))})
                        Else
                            arrNewSeries(i).Add(m_arrSeries(i)(j))
                            arrNewSeriesAcum(i).Add(m_arrSeriesAcum(i)(j))
                        End If
                End Select
            Next
        Next
        ' Start animation
        Try
            ' Only rise and wave produce frames; any other animation style falls straight through
            ' to the restore below.
            Select Case style
                Case STYLEANIMATION.STYLEANIMATION_RISE ' Rise
                    ' i is a percentage, and every component follows base + i * (target - base) /
                    ' 100. For example, intStart 0, intEnd 100 and intStep 10 give 11 frames at 0,
                    ' 10, ..., 100.
                    For i As Double = intStart To intEnd Step intStep
                        For j As Integer = 0 To m_arrSeries.Length - 1
                            For k As Integer = 0 To m_arrSeries(j).Count - 1
                                Select Case m_lngStyle
                                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
                                        m_arrSeries(j)(k) = New Double() {CDbl(arrNewSeries(j)(k)(0)), CDbl(arrNewSeries(j)(k)(1)), CDbl(arrNewSeries(j)(k)(2))}
                                        ' Only the third component grows, starting from the first.
                                        ' For {5, 8, 20} at i = 50 it becomes 5 + 50 * 15 / 100 =
                                        ' 12.5, while the second stays 8.
                                        m_arrSeries(j)(k)(2) = arrNewSeries(j)(k)(0) + (i * (arrNewSeries(j)(k)(2) - arrNewSeries(j)(k)(0))) / 100
                                    Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_LINE
                                        m_arrSeries(j)(k) = New Double() {CDbl(arrNewSeries(j)(k)(0)), CDbl(arrNewSeries(j)(k)(1))}
                                        ' XY points move outward from the series middle point
                                        ' toward their real coordinates, both axes at once.
                                        m_arrSeries(j)(k)(0) = m_dblSeriesMiddleX + (i * (arrNewSeries(j)(k)(0) - m_dblSeriesMiddleX)) / 100
                                        m_arrSeries(j)(k)(1) = m_dblSeriesMiddleY + (i * (arrNewSeries(j)(k)(1) - m_dblSeriesMiddleY)) / 100
                                    Case STYLE2D3D.STYLE2D_HIGHLOW
                                        m_arrSeries(j)(k) = New Double() {CDbl(arrNewSeries(j)(k)(0)), CDbl(arrNewSeries(j)(k)(1))}
                                        ' Both the high and the low value rise from the series
                                        ' minimum Y.
                                        m_arrSeries(j)(k)(0) = m_dblSeriesMinY + (i * (arrNewSeries(j)(k)(0) - m_dblSeriesMinY)) / 100
                                        m_arrSeries(j)(k)(1) = m_dblSeriesMinY + (i * (arrNewSeries(j)(k)(1) - m_dblSeriesMinY)) / 100
                                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                                        m_arrSeries(j)(k) = New Double() {CDbl(arrNewSeries(j)(k)(0)), CDbl(arrNewSeries(j)(k)(1)), CDbl(arrNewSeries(j)(k)(2)), CDbl(arrNewSeries(j)(k)(3))}
                                        ' The fourth component grows out of the third; the first
                                        ' three keep their saved values.
                                        m_arrSeries(j)(k)(3) = arrNewSeries(j)(k)(2) + (i * (arrNewSeries(j)(k)(3) - arrNewSeries(j)(k)(2))) / 100
                                    Case STYLE2D3D.STYLE2D_GANTT ' Gantt
                                        m_arrSeries(j)(k) = New Object() {arrNewSeries(j)(k)(0), arrNewSeries(j)(k)(1), arrNewSeries(j)(k)(2)}
                                        ' Start and end dates are interpolated in ticks from the
                                        ' x-axis minimum date, so bars stretch out from the left
                                        ' edge; the third value scales from zero.
                                        m_arrSeries(j)(k)(0) = New DateTime(m_XAxisMinDateTime.Ticks + ((CType(arrNewSeries(j)(k)(0), DateTime).Ticks - m_XAxisMinDateTime.Ticks) * (i / 100.0#)))
                                        m_arrSeries(j)(k)(1) = New DateTime(m_XAxisMinDateTime.Ticks + ((CType(arrNewSeries(j)(k)(1), DateTime).Ticks - m_XAxisMinDateTime.Ticks) * (i / 100.0#)))
                                        m_arrSeries(j)(k)(2) = (i * arrNewSeries(j)(k)(2)) / 100
                                    Case STYLE2D3D.STYLE2D_GAUGE
                                        ' Each gauge j rises from its own scale minimum, not from
                                        ' zero.
                                        m_arrSeries(j)(k) = GaugesScaleMinimum(j) + (i * (arrNewSeries(j)(k) - GaugesScaleMinimum(j))) / 100
                                    Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                                        m_arrSeries(j)(k) = New Object() {arrNewSeries(j)(k)(0), arrNewSeries(j)(k)(1)}
                                        ' The date on X is kept as saved, and only Y moves from
                                        ' the series middle Y.
                                        m_arrSeries(j)(k)(1) = m_dblSeriesMiddleY + (i * (arrNewSeries(j)(k)(1) - m_dblSeriesMiddleY)) / 100
                                    Case Else
                                        If m_lngStyle >= STYLE2D3D.STYLE3D_BAR Then
                                            m_arrSeries(j)(k) = New Double() {CDbl(arrNewSeries(j)(k)(0)), CDbl(arrNewSeries(j)(k)(1)), CDbl(arrNewSeries(j)(k)(2))}
                                            ' All three coordinates grow from the series minimums
                                            ' on their own axes.
                                            m_arrSeries(j)(k)(0) = m_dblSeriesMinX + (i * (arrNewSeries(j)(k)(0) - m_dblSeriesMinX)) / 100
                                            m_arrSeries(j)(k)(1) = m_dblSeriesMinY + (i * (arrNewSeries(j)(k)(1) - m_dblSeriesMinY)) / 100
                                            m_arrSeries(j)(k)(2) = m_dblSeriesMinZ + (i * (arrNewSeries(j)(k)(2) - m_dblSeriesMinZ)) / 100
                                        Else
                                            ' 2D style
                                            If arrNewSeries(j)(k) Is Nothing = False Then
                                                ' With a non-negative minimum Y, bars grow from that
                                                ' minimum, and accumulated values grow from their
                                                ' own minimum. For min 10, target 30 and i = 25 the
                                                ' result is 10 + 25 * 20 / 100 = 15. With a negative
                                                ' minimum, values grow from zero instead, so bars
                                                ' extend both up and down.
                                                If m_dblSeriesMinY >= 0 Then
                                                    m_arrSeries(j)(k) = m_dblSeriesMinY + (i * (arrNewSeries(j)(k) - m_dblSeriesMinY)) / 100
                                                    m_arrSeriesAcum(j)(k) = m_dblSeriesMinYAcum + (i * (arrNewSeriesAcum(j)(k) - m_dblSeriesMinYAcum)) / 100
                                                Else
                                                    m_arrSeries(j)(k) = (i * arrNewSeries(j)(k)) / 100
                                                    m_arrSeriesAcum(j)(k) = (i * arrNewSeriesAcum(j)(k)) / 100
                                                End If
                                            Else
                                                m_arrSeries(j)(k) = Nothing
                                                m_arrSeriesAcum(j)(k) = Nothing
                                            End If
                                        End If
                                End Select
                            Next
                        Next
                        ' Do calcs
                        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
                            m_DoCalcAdditional()
                        End If
                        ' Cached computed values must be invalidated, or the rebuild would draw
                        ' the previous frame's numbers.
                        m_blnComputedDoublesValid = False
                        ' Rebuilds the graph, repaints synchronously and lets pending messages
                        ' run, so each frame becomes visible before the next one overwrites the
                        ' series.
                        m_RefreshGraph(True)
                        Me.Refresh()
                        Application.DoEvents()
                    Next

                Case STYLEANIMATION.STYLEANIMATION_WAVE ' Wave
                    Dim dblX As Double
                    Dim indexX, dblY As Integer
                    For j As Double = intStart To intEnd Step intStep
                        ' dblX marks how far the wave front has reached across the points. With
                        ' m_lngNumX = 10 and j = 35, dblX is 3.5 and indexX is 3. Points 0 to 2
                        ' are then at 100 percent, point 3 at 50 percent and points 4 onward at 0.
                        dblX = (m_lngNumX * j) / 100
                        indexX = Floor(dblX)

                        ' Point indexes are taken from series 0, so every other series needs at
                        ' least that many points; otherwise the exception ends the frames early.
                        For k As Integer = 0 To m_arrSeries(0).Count - 1
                            If k > indexX Then
                                ' Not animating
                                dblY = 0
                            ElseIf k < indexX Then
                                ' Done already
                                dblY = 100
                            Else
                                ' Animating now
                                dblY = CInt((dblX - indexX) * 100)
                            End If

                            ' Every series gets the same per-point percentage dblY, with the same
                            ' formulas as rise except where noted.
                            For i As Integer = 0 To m_arrSeries.Length - 1
                                Select Case m_lngStyle
                                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
                                        m_arrSeries(i)(k) = New Double() {CDbl(arrNewSeries(i)(k)(0)), CDbl(arrNewSeries(i)(k)(1)), CDbl(arrNewSeries(i)(k)(2))}
                                        m_arrSeries(i)(k)(2) = arrNewSeries(i)(k)(0) + (dblY * (arrNewSeries(i)(k)(2) - arrNewSeries(i)(k)(0))) / 100
                                    Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_LINE
                                        m_arrSeries(i)(k) = New Double() {CDbl(arrNewSeries(i)(k)(0)), CDbl(arrNewSeries(i)(k)(1))}
                                        m_arrSeries(i)(k)(0) = m_dblSeriesMiddleX + (dblY * (arrNewSeries(i)(k)(0) - m_dblSeriesMiddleX)) / 100
                                        m_arrSeries(i)(k)(1) = m_dblSeriesMiddleY + (dblY * (arrNewSeries(i)(k)(1) - m_dblSeriesMiddleY)) / 100
                                    Case STYLE2D3D.STYLE2D_HIGHLOW
                                        m_arrSeries(i)(k) = New Double() {CDbl(arrNewSeries(i)(k)(0)), CDbl(arrNewSeries(i)(k)(1))}
                                        m_arrSeries(i)(k)(0) = m_dblSeriesMinY + (dblY * (arrNewSeries(i)(k)(0) - m_dblSeriesMinY)) / 100
                                        m_arrSeries(i)(k)(1) = m_dblSeriesMinY + (dblY * (arrNewSeries(i)(k)(1) - m_dblSeriesMinY)) / 100
                                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                                        m_arrSeries(i)(k) = New Double() {CDbl(arrNewSeries(i)(k)(0)), CDbl(arrNewSeries(i)(k)(1)), CDbl(arrNewSeries(i)(k)(2)), CDbl(arrNewSeries(i)(k)(3))}
                                        m_arrSeries(i)(k)(3) = arrNewSeries(i)(k)(2) + (dblY * (arrNewSeries(i)(k)(3) - arrNewSeries(i)(k)(2))) / 100
                                    Case STYLE2D3D.STYLE2D_GANTT ' Gantt
                                        m_arrSeries(i)(k) = New Object() {arrNewSeries(i)(k)(0), arrNewSeries(i)(k)(1), arrNewSeries(i)(k)(2)}
                                        m_arrSeries(i)(k)(0) = New DateTime(m_XAxisMinDateTime.Ticks + ((CType(arrNewSeries(i)(k)(0), DateTime).Ticks - m_XAxisMinDateTime.Ticks) * (dblY / 100.0#)))
                                        m_arrSeries(i)(k)(1) = New DateTime(m_XAxisMinDateTime.Ticks + ((CType(arrNewSeries(i)(k)(1), DateTime).Ticks - m_XAxisMinDateTime.Ticks) * (dblY / 100.0#)))
                                        m_arrSeries(i)(k)(2) = (dblY * arrNewSeries(i)(k)(2)) / 100
                                    Case STYLE2D3D.STYLE2D_GAUGE
                                        ' Unlike rise, gauges in the wave style grow from zero
                                        ' rather than from the gauge scale minimum.
                                        m_arrSeries(i)(k) = (dblY * arrNewSeries(i)(k)) / 100
                                    Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                                        m_arrSeries(i)(k) = New Object() {arrNewSeries(i)(k)(0), arrNewSeries(i)(k)(1)}
                                        m_arrSeries(i)(k)(1) = m_dblSeriesMiddleY + (dblY * (arrNewSeries(i)(k)(1) - m_dblSeriesMiddleY)) / 100
                                    Case Else
                                        If m_lngStyle >= STYLE2D3D.STYLE3D_BAR Then
                                            m_arrSeries(i)(k) = New Double() {CDbl(arrNewSeries(i)(k)(0)), CDbl(arrNewSeries(i)(k)(1)), CDbl(arrNewSeries(i)(k)(2))}
                                            m_arrSeries(i)(k)(0) = m_dblSeriesMinX + (dblY * (arrNewSeries(i)(k)(0) - m_dblSeriesMinX)) / 100
                                            m_arrSeries(i)(k)(1) = m_dblSeriesMinY + (dblY * (arrNewSeries(i)(k)(1) - m_dblSeriesMinY)) / 100
                                            m_arrSeries(i)(k)(2) = m_dblSeriesMinZ + (dblY * (arrNewSeries(i)(k)(2) - m_dblSeriesMinZ)) / 100
                                        Else
                                            ' 2D style
                                            If arrNewSeries(i)(k) Is Nothing = False Then
                                                ' Same baseline choice as in rise: the minimum when
                                                ' it is non-negative, otherwise zero.
                                                If m_dblSeriesMinY >= 0 Then
                                                    m_arrSeries(i)(k) = m_dblSeriesMinY + (dblY * (arrNewSeries(i)(k) - m_dblSeriesMinY)) / 100
                                                    m_arrSeriesAcum(i)(k) = m_dblSeriesMinYAcum + (dblY * (arrNewSeriesAcum(i)(k) - m_dblSeriesMinYAcum)) / 100
                                                Else
                                                    m_arrSeries(i)(k) = (dblY * arrNewSeries(i)(k)) / 100
                                                    m_arrSeriesAcum(i)(k) = (dblY * arrNewSeriesAcum(i)(k)) / 100
                                                End If
                                            Else
                                                m_arrSeries(i)(k) = Nothing
                                                m_arrSeriesAcum(i)(k) = Nothing
                                            End If
                                        End If
                                End Select
                            Next i
                        Next k
                        ' Do calcs
                        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
                            m_DoCalcAdditional()
                        End If
                        m_blnComputedDoublesValid = False
                        m_RefreshGraph(True)
                        Me.Refresh()
                        Application.DoEvents()
                    Next
            End Select
        Catch ex As Exception
        End Try
        ' Restore
        m_arrSeries = arrNewSeries
        ' Together with the line above, the snapshot becomes the live data again. The chart
        ' therefore ends on its exact values even if the last step fell short of 100 or an
        ' exception stopped the frames, since the empty Catch lets execution reach this point.
        m_arrSeriesAcum = arrNewSeriesAcum
        m_blnAnimating = False
        ' The additional calculation is rerun on the restored values, so bar-like styles do not
        ' keep results computed from the last partial frame.
        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
            m_DoCalcAdditional()
        End If
        ' A final invalidate and rebuild for the restored data; unlike the frames, no synchronous
        ' Refresh or DoEvents follows.
        m_blnComputedDoublesValid = False
        m_RefreshGraph(True)
    End Sub
#End Region
End Class
