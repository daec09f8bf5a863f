' Computes the values the drawing code needs before a chart is painted: Y extremes, range and
' zero-line offset, per-series absolute sums, per-point sums across series, and running stacked
' totals. m_DoCalc is the entry point: it checks the first point's shape against the current
' style, finds the longest series, then either dispatches to a routine for gauges, date-time XY,
' Gantt, XY, XYZ or multi-value points, or handles plain numeric series itself. Every result is
' stored in fields of the partial class that the painting code reads later. Axis scale modes
' override the scanned bounds after each scan. Several routines swallow exceptions, so fields can
' be left partly updated.
Imports System.ComponentModel

Partial Public Class Super2d3dGraph
  Inherits UserControl

  'FINAL ARRAY

  'ACUMULATIVE ARRAY

  'GENERAL DATA

#Region " CALCULATIONS "
  ''' <summary>
  ''' Each point here is an array whose element 0 is a date and element 1 a Y value. One pass over
  ''' every point of every series tracks the earliest and latest dates, the Y extremes and each
  ''' series' sum of absolute Y values.
  ''' </summary>
  <Description("Realiza cálculos de un array con valores multidimensionales que especifican coordenadas X e Y previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")> _
  Private Sub m_DoCalcMulti2dDateTime()
    Try

      Dim datmin As Date
      Dim datmax As Date

      ' Series 0 must hold at least one point, because every bound is seeded from it; if its X is
      ' not a date, no field is touched.
      If Not IsDate(m_arrSeries(0)(0)(0)) Then Exit Sub

      datmin = m_arrSeries(0)(0)(0)
      datmax = datmin
      m_dblSeriesMaxY = m_arrSeries(0)(0)(1)
      m_dblSeriesMinY = m_dblSeriesMaxY

      ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))

      For j As Integer = 0 To UBound(m_arrSeries)
        For Each num As Object In m_arrSeries(j)

          If num(0) < datmin Then
            datmin = num(0)
          End If

          If num(0) > datmax Then
            datmax = num(0)
          End If

          If num(1) > m_dblSeriesMaxY Then
            m_dblSeriesMaxY = num(1)
          End If

          If num(1) < m_dblSeriesMinY Then
            m_dblSeriesMinY = num(1)
          End If

          m_dblSeriesRangeSumY(j) += Math.Abs(num(1))

        Next
      Next

      ' Only the automatic modes use the scanned date span; any other mode takes the user-set date
      ' limits.
      If m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC Or m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
        m_XAxisMinDateTime = datmin
        m_XAxisMaxDateTime = datmax
      Else
        m_XAxisMinDateTime = m_XAxisScaleMinimumDateTime
        m_XAxisMaxDateTime = m_XAxisScaleMaximumDateTime
      End If

      If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
        m_dblSeriesMinY = m_YAxisScaleMinimum
        m_dblSeriesMaxY = m_YAxisScaleMaximum
      End If

      '//The height of the grid
      m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY) '// equivalent to 100 %
      If m_dblSeriesRangeY = 0 Then m_dblSeriesRangeY = 1 ' to avoid dividing by zero errors
      ' If both bounds have the same sign, zero lies outside the range and the offset is 0;
      ' otherwise it is the distance from the bottom to zero. Example: min -20, max 80 gives range
      ' 100 and middle 20.
      If (m_dblSeriesMaxY * m_dblSeriesMinY) > 0 Then
        m_dblSeriesMiddleY = 0
      Else
        m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)
      End If

    Catch e As Exception
      ' Any failure is swallowed, keeping whatever fields were already assigned.
      Application.DoEvents()
    End Try
  End Sub
  ''' <summary>
  ''' Element 0 of each Gantt point is a start date and its second-to-last element an end date; the
  ''' scan finds the overall span. Accumulated entries are sized but left empty, and Y bounds change
  ''' only in fixed mode.
  ''' </summary>
  Private Sub m_DoCalcGantt()
    ReDim m_arrSeriesAcum(UBound(m_arrSeries))
    Try
      Dim datmin As Date = m_arrSeries(0)(0)(0)
      ' The seed reads element 1 while the loop reads the second-to-last element; both refer to
      ' the same element only for three-element points.
      Dim datmax As Date = m_arrSeries(0)(0)(1)

      For j As Integer = 0 To UBound(m_arrSeries)
        For Each num As Object In m_arrSeries(j)

          If num(0) < datmin Then
            datmin = num(0)
          End If

          If num(UBound(num) - 1) > datmax Then
            datmax = num(UBound(num) - 1)
          End If

        Next
      Next

      If m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC Or m_XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
        m_XAxisMinDateTime = datmin
        m_XAxisMaxDateTime = datmax
      Else
        m_XAxisMinDateTime = m_XAxisScaleMinimumDateTime
        m_XAxisMaxDateTime = m_XAxisScaleMaximumDateTime
      End If

      If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
        m_dblSeriesMinY = m_YAxisScaleMinimum
        m_dblSeriesMaxY = m_YAxisScaleMaximum
      End If

    Catch
    End Try

  End Sub

  ''' <summary>
  ''' Gives 0 for Nothing, the element count for arrays and 1 for a scalar, so it can be compared
  ''' with the dimension count the style expects.
  ''' </summary>
  Private Function GetValueDimensions(ByVal value As Object) As Integer
    If value Is Nothing Then
      Return 0
    End If

    If (IsArray(value)) Then
      Return value.Length
    End If

    Return 1
  End Function

  <Description("Realiza cálculos previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")> _
  Private Sub m_DoCalc()
    If Not IsArray(m_arrSeries) Then Exit Sub

    ' The current style's position in values selects the expected point dimension count from
    ' chartDimensions.
    Dim dim_value As Integer = chartDimensions((Array.IndexOf(values, m_lngStyle)))

    ' A shape mismatch sets m_lngNumX to 0 to mean nothing to draw, and exits before any other
    ' field is recomputed.
    If m_arrSeries(0).Count > 0 AndAlso GetValueDimensions(m_arrSeries(0)(0)) <> dim_value Then
      m_lngNumX = 0
      Exit Sub
    End If

    Dim lngCurXX As Long

    '//Gets the max count of data to store it
    m_lngNumX = m_arrSeries(0).Count

    ' m_lngNumX ends as the longest series length, e.g. series of 3, 5 and 4 points give 5.
    For j As Long = 1 To UBound(m_arrSeries)
      If m_arrSeries(j).Count > m_lngNumX Then
        m_lngNumX = m_arrSeries(j).Count
      End If
    Next

    If m_lngNumX = 0 Then
      Exit Sub
    End If

    ' Gauges keep their own per-series bounds, so none of the shared stacking below runs for them.
    If m_lngStyle = STYLE2D3D.STYLE2D_GAUGE Then
      m_DoCalcGauge()
      Exit Sub
    End If

    If m_arrSeries(0).Count > 0 Then
      If IsArray(m_arrSeries(0)(0)) Then
        If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Or IsDate(m_arrSeries(0)(0)) Then
          m_DoCalcMulti2dDateTime()

        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
          m_DoCalcGantt()

        ElseIf (m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE _
            Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV _
            Or m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE) Then
          m_DoCalcMulti2d()

        ElseIf m_lngStyle >= STYLE2D3D.STYLE3D_COLUMN_XYZ Then
          m_DoCalcMultiXYZ()

        Else
          m_DoCalcMulti()
        End If
        ' Array-shaped points never reach the sum and stacking code below; the routine called
        ' above is solely responsible for them.
        Exit Sub
      Else
        ' Calculate as simple array
        m_dblSeriesMaxY = m_arrSeries(0)(0)
        m_dblSeriesMinY = m_arrSeries(0)(0)
      End If
    End If

    ' From here each series is a list of plain numbers, each converted to Double by the loop.
    ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))
    For j As Long = 0 To UBound(m_arrSeries)
      For Each num As Double In m_arrSeries(j)
        Select Case m_YAxisScaleMode
          Case SCALEMODE.SCALEMODE_FIXED
            ' Fixed mode clamps a value: below the minimum it becomes the minimum, above it is
            ' shifted down by the minimum, then capped at the maximum. With min 10 and max 50: 5
            ' gives 10, 30 gives 20, 70 gives 50. Only the per-series sums keep these values,
            ' since the bounds are replaced just after the loop.
            If num < m_YAxisScaleMinimum Then
              num = m_YAxisScaleMinimum
            ElseIf num > m_YAxisScaleMinimum Then
              num -= m_YAxisScaleMinimum
            End If
            If num > m_YAxisScaleMaximum Then
              num = m_YAxisScaleMaximum
            End If
        End Select
        If num > m_dblSeriesMaxY Then
          m_dblSeriesMaxY = num
        End If
        If num < m_dblSeriesMinY Then
          m_dblSeriesMinY = num
        End If
        m_dblSeriesRangeSumY(j) += Math.Abs(num)
      Next
    Next

    ' Custom intervals widen the scanned bounds so every custom tick value fits.
    If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
      m_dblSeriesMinY = m_YAxisScaleMinimum
      m_dblSeriesMaxY = m_YAxisScaleMaximum
    ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
      m_dblSeriesMinY = 0
      m_dblSeriesMaxY = m_dblSeriesMaxY
    ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
      m_dblSeriesMinY = Math.Min(m_dblSeriesMinY, MinArray(m_YAxisValues))
      m_dblSeriesMaxY = Math.Max(m_dblSeriesMaxY, MaxArray(m_YAxisValues))
    End If


    '//The height of the grid
    m_dblSeriesRangeY = Math.Abs(m_dblSeriesMaxY - m_dblSeriesMinY) '// equivalent to 100 %
    If m_dblSeriesRangeY = 0 Then m_dblSeriesRangeY = 1 ' to avoid dividing by zero errors
    ' Same zero-line rule as the date-time path.
    If (m_dblSeriesMaxY * m_dblSeriesMinY) > 0 Then
      m_dblSeriesMiddleY = 0
    Else
      m_dblSeriesMiddleY = Math.Abs(m_dblSeriesMinY)
    End If

    '//Sum of all the series
    ReDim m_arrSeriesSum(m_lngNumX - 1)
    For j As Long = 0 To UBound(m_arrSeries)
      lngCurXX = 0
      For Each num As Object In m_arrSeries(j)
        If lngCurXX > UBound(m_arrSeriesSum) Then
          ReDim Preserve m_arrSeriesSum(lngCurXX)
          m_lngNumX = lngCurXX
        End If
        ' The first series overwrites each slot and later series add to it. Example: series {3,
        ' -2} and {1, 4} give sums {4, 6}.
        If j = 0 Then
          m_arrSeriesSum(lngCurXX) = Math.Abs(num)
        Else
          m_arrSeriesSum(lngCurXX) += Math.Abs(num)
        End If
        lngCurXX += 1
      Next
    Next

    ' Stacked extremes are seeded with the first raw value, so they always include it.
    m_dblSeriesMaxYAcum = m_arrSeries(0)(0)
    m_dblSeriesMinYAcum = m_arrSeries(0)(0)

    '//Accumulative series
    Dim t(m_lngNumX - 1) As Double
    ' t keeps the running total at each X index, so series j's list holds its values stacked on
    ' all earlier series. With {3, -2} and {1, 4}: stacked lists are {3, -2} and {4, 2}, stacked
    ' min -2, max 4.
    ReDim m_arrSeriesAcum(UBound(m_arrSeries))
    For j As Long = 0 To UBound(m_arrSeries)
      lngCurXX = 0
      m_arrSeriesAcum(j) = New ArrayList
      For Each num As Object In m_arrSeries(j)
        If lngCurXX > UBound(t) Then
          ReDim Preserve t(lngCurXX)
        End If
        If j = 0 Then
          t(lngCurXX) = num
        Else
          t(lngCurXX) += num
        End If
        m_arrSeriesAcum(j).Add(t(lngCurXX))

        If t(lngCurXX) < m_dblSeriesMinYAcum Then
          m_dblSeriesMinYAcum = t(lngCurXX)
        End If
        If t(lngCurXX) > m_dblSeriesMaxYAcum Then
          m_dblSeriesMaxYAcum = t(lngCurXX)
        End If

        lngCurXX += 1
      Next

    Next

    ' Custom intervals are not applied to the stacked bounds.
    If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
      m_dblSeriesMinYAcum = m_YAxisScaleMinimum
      m_dblSeriesMaxYAcum = m_YAxisScaleMaximum
    ElseIf m_YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
      m_dblSeriesMinYAcum = 0
      m_dblSeriesMaxYAcum = m_dblSeriesMaxYAcum
    End If

    m_dblSeriesRangeYAcum = Math.Abs(m_dblSeriesMaxYAcum - m_dblSeriesMinYAcum) '// equivalent to 100 %
    If m_dblSeriesRangeYAcum = 0 Then m_dblSeriesRangeYAcum = 1 ' to avoid dividing by zero errors
    If (m_dblSeriesMaxYAcum * m_dblSeriesMinYAcum) > 0 Then
      m_dblSeriesMiddleYAcum = 0
    Else
      m_dblSeriesMiddleYAcum = Math.Abs(m_dblSeriesMinYAcum)
    End If

    ' Called only after every shared field above is set.
    Call m_DoCalcAdditional()

  End Sub

  ''' <summary>
  ''' Each series is one gauge. Missing per-gauge settings are filled from the Y axis defaults, then
  ''' each gauge's bounds and range are computed alone.
  ''' </summary>
  Private Sub m_DoCalcGauge()
    Dim num As Double

    Dim lngNumSeries As Integer = UBound(m_arrSeries)
    '//Accumulative series
    ReDim m_arrSeriesAcum(lngNumSeries)
    ReDim m_GaugesMax(lngNumSeries)
    ReDim m_GaugesMin(lngNumSeries)
    ReDim m_GaugesRange(lngNumSeries)

    Try
      ' A missing settings array gets one default entry; the next check expands it when there are
      ' more series.
      If m_GaugesScaleMode Is Nothing Then
        ReDim m_GaugesScaleMode(0)
        m_GaugesScaleMode(0) = m_YAxisScaleMode
      End If
      ' When the array is shorter than the series count, every entry is reset to the default, so
      ' partial per-gauge settings are replaced rather than extended.
      If UBound(m_GaugesScaleMode) < lngNumSeries Then
        ReDim m_GaugesScaleMode(lngNumSeries)
        For i As Long = 0 To lngNumSeries
          m_GaugesScaleMode(i) = m_YAxisScaleMode
        Next
      End If

      If m_GaugesScaleMinimum Is Nothing Then
        ReDim m_GaugesScaleMinimum(0)
        m_GaugesScaleMinimum(0) = m_YAxisScaleMinimum
      End If
      If UBound(m_GaugesScaleMinimum) < lngNumSeries Then
        ReDim Preserve m_GaugesScaleMinimum(lngNumSeries)
        For i As Long = 0 To lngNumSeries
          m_GaugesScaleMinimum(i) = m_YAxisScaleMinimum
        Next
      End If

      If m_GaugesScaleMaximum Is Nothing Then
        ReDim m_GaugesScaleMaximum(0)
        m_GaugesScaleMaximum(0) = m_YAxisScaleMaximum
      End If
      If UBound(m_GaugesScaleMaximum) < lngNumSeries Then
        ReDim m_GaugesScaleMaximum(lngNumSeries)
        For i As Long = 0 To lngNumSeries
          m_GaugesScaleMaximum(i) = m_YAxisScaleMaximum
        Next
      End If

      If m_GaugesDividersCount Is Nothing Then
        ReDim m_GaugesDividersCount(0)
        m_GaugesDividersCount(0) = m_lngNumDividersY
      End If
      If UBound(m_GaugesDividersCount) < lngNumSeries Then
        ReDim m_GaugesDividersCount(lngNumSeries)
        For i As Long = 0 To lngNumSeries
          m_GaugesDividersCount(i) = m_lngNumDividersY
        Next
      End If

      If m_GaugesNumericFormat Is Nothing Then
        ReDim m_GaugesNumericFormat(0)
        m_GaugesNumericFormat(0) = YAxisNumericFormat
      End If
      If UBound(m_GaugesNumericFormat) < lngNumSeries Then
        ReDim m_GaugesNumericFormat(lngNumSeries)
        For i As Long = 0 To lngNumSeries
          m_GaugesNumericFormat(i) = YAxisNumericFormat
        Next
      End If

      ' Each gauge must hold at least one value, as its bounds are seeded from the first.
      For j As Long = 0 To lngNumSeries
        m_GaugesMax(j) = m_arrSeries(j)(0)
        m_GaugesMin(j) = m_arrSeries(j)(0)

        For Each num In m_arrSeries(j)
          Select Case m_GaugesScaleMode(j)
            Case SCALEMODE.SCALEMODE_FIXED
              If num < m_GaugesMin(j) Then
                num = m_GaugesMin(j)
              ElseIf num > m_GaugesMin(j) Then
                num -= m_GaugesMin(j)
              End If
              If num > m_GaugesMax(j) Then
                num = m_GaugesMax(j)
              End If
          End Select
          If num > m_GaugesMax(j) Then
            m_GaugesMax(j) = num
          End If
          If num < m_GaugesMin(j) Then
            m_GaugesMin(j) = num
          End If
        Next
        ' Fixed mode replaces the scanned bounds with this gauge's configured limits; automatic
        ' from zero pins the minimum to 0.
        If m_GaugesScaleMode(j) = SCALEMODE.SCALEMODE_FIXED Then
          m_GaugesMin(j) = m_GaugesScaleMinimum(j)
          m_GaugesMax(j) = m_GaugesScaleMaximum(j)
        ElseIf m_GaugesScaleMode(j) = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO Then
          m_GaugesMin(j) = 0
          m_GaugesMax(j) = m_GaugesMax(j)
        End If

        m_GaugesRange(j) = Math.Abs(m_GaugesMax(j) - m_GaugesMin(j)) '// equivalent to 100 %
        If m_GaugesRange(j) = 0 Then m_GaugesRange(j) = 1 ' to avoid dividing by zero errors


        ' Each pass overwrites this field, so it ends holding the last gauge's range, e.g. gauge 2
        ' of three.
        m_dblSeriesRangeY = m_GaugesRange(j)
      Next
    Catch e As Exception
    End Try
  End Sub

#End Region

End Class
