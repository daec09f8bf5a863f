' Draws the high-low, scatter, date-time scatter and date-time line charts onto the shared
' graphics _g inside a given plot rectangle. Each routine walks every series in m_arrSeries,
' treats items as two-value arrays, and maps them to pixels from the series minimum, range and
' middle fields, or, for date-time X, from the ticks between m_XAxisMinDateTime and
' m_XAxisMaxDateTime. When values or hot spots are enabled, drawn items also add a ValueCaption to
' m_vcc, so the scaling fields and m_vcc must be set up before these routines run. Each routine
' returns at once when m_lngNumX is zero.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Text

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' Draws one vertical gradient bar per item spanning its two values, with the series side by
    ''' side inside each X slot. The first pass fills bars and draws their shadows; the second
    ''' refills them so fills and borders lie above every shadow, then adds borders and captions.
    ''' </summary>
    Private Sub m_DrawHighLow(ByVal r As Rectangle)
        Dim sFormat As New StringFormat
        Dim dblWID As Double

        ' количество пар на экран
        If m_lngNumX = 0 Then Exit Sub

        ' get number of series
        Dim sc As Long = UBound(m_arrSeries)

        ' горизонтальный масштаб
        Dim xscale As Double = r.Width / m_lngNumX
        ' ширина пары
        dblWID = xscale * (0.75 / (sc + 1))

        Dim dblStartY As Double
        Dim dblEndY As Double
        Dim dblY As Double

        ' центр
        Dim centerY As Double
        ' centerY subtracts the same middle offset that each value mapping below subtracts, so the
        ' two cancel and a bar edge lands at r.Bottom - (value - m_dblSeriesMinY) /
        ' m_dblSeriesRangeY * r.Height.
        centerY = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

        Dim pArr As New Pen(Color.Black, 2)
        ' draw bars
        Dim i As Long
        For i = 0 To sc
            ' With r.Width 400 and m_lngNumX 4, xscale is 100; with two series (sc = 1), dblWID is
            ' 100 * 0.75 / 2 = 37.5, so series 0 starts 12.5 pixels into each slot and series 1 at
            ' 50, leaving 12.5 pixels of margin on either side.
            Dim leftX As Double = r.Left + dblWID * i + xscale * 0.125
            Dim j As Integer = 0
            Dim e As IEnumerator = m_arrSeries(i).GetEnumerator
            Do While e.MoveNext
                Try
                    ' A non-array item ends the whole routine, so later items, later series and
                    ' the second pass are not drawn.
                    If Not IsArray(e.Current) Then Exit Sub
                    Dim clrStart As Color
                    Dim clrEnd As Color
                    Dim ls As Color
                    Dim rs As Color
                    ' Fills the gradient end colors and the two colors later passed to
                    ' m_DrawRectShadow for item j of series i.
                    m_CalculateColorRampFromItem(i, j, clrStart, clrEnd, ls, rs, True, 0.2)
                    ' draw region
                    dblStartY = (e.Current(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    dblEndY = (e.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

                    ' dblEndY must end up as the larger offset because it becomes the bar top, so
                    ' a pair given high-first or low-first draws the same bar; e.g. values 30 and
                    ' 10 with min 0, range 100 and height 200 give offsets 60 and 20, a 40-pixel
                    ' bar whose top is 60 pixels up.
                    If dblStartY < dblEndY Then
                        dblY = dblEndY - dblStartY
                    Else
                        dblY = dblStartY - dblEndY
                        dblEndY = dblStartY
                    End If
                    ' Equal values still draw a bar 1 pixel high.
                    If dblY < 1 Then dblY = 1

                    Dim rect As Rectangle
                    ' The bar is centred on leftX + dblWID / 2 with the width from
                    ' m_sngCalcThickness; the Double coordinates are converted to the integer
                    ' Rectangle fields here.
                    rect = New Rectangle(leftX + dblWID / 2 - m_sngCalcThickness(dblWID) / 2, _
                                centerY - dblEndY, m_sngCalcThickness(dblWID), dblY)
                    Using br As New LinearGradientBrush(rect, clrStart, clrEnd, LinearGradientMode.Vertical)
                        _g.FillRectangle(br, rect)
                    End Using
                    m_DrawRectShadow(rect, ls, rs)
                Catch lExc As Exception
                        ' ignore
                End Try
                ' j and leftX advance outside the Try, so an item that throws still leaves later
                ' items in their own slot and color index.
                j += 1
                leftX += xscale
            Loop
        Next

        ' frame
        sFormat.LineAlignment = StringAlignment.Center
        sFormat.FormatFlags = StringFormatFlags.NoWrap
        sFormat.Alignment = StringAlignment.Center
        ' Repeats the first pass's geometry exactly so borders and caption zones match the
        ' shadowed bars.
        For i = 0 To sc
            Dim leftX As Double = r.Left + dblWID * i + xscale * 0.125
            Dim j As Integer = 0
            Dim e As IEnumerator = m_arrSeries(i).GetEnumerator
            Do While e.MoveNext
                Try
                    If Not IsArray(e.Current) Then Exit Sub
                    Dim clrStart As Color
                    Dim clrEnd As Color
                    Dim ls As Color
                    Dim rs As Color
                    m_CalculateColorRampFromItem(i, j, clrStart, clrEnd, ls, rs, True, 0.2)
                    ' draw region
                    dblStartY = (e.Current(0) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    dblEndY = (e.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
                    If dblStartY < dblEndY Then
                        dblY = dblEndY - dblStartY
                    Else
                        dblY = dblStartY - dblEndY
                        dblEndY = dblStartY
                    End If
                    If dblY < 1 Then dblY = 1

                    Dim rect As Rectangle
                    rect = New Rectangle(leftX + dblWID / 2 - m_sngCalcThickness(dblWID) / 2, _
                                centerY - dblEndY, m_sngCalcThickness(dblWID), dblY)
                    Using br As New LinearGradientBrush(rect, clrStart, clrEnd, LinearGradientMode.Vertical)
                        _g.FillRectangle(br, rect)
                    End Using
                    ' 3D border
                    _g.DrawRectangle(m_arrSeriesBorderStyle(i), rect)

                    ' values
                    If (m_blnShowValues Or m_blnHotSpots) Then
                        ' The caption is anchored 10 pixels above the bar top and reads "first /
                        ' second" in m_strValuesFormat; the bar rectangle becomes its hot-spot
                        ' zone.
                        Dim vc As New ValueCaption(i, j, leftX + dblWID / 2, centerY - dblEndY - 10, Val(e.Current(0)).ToString(m_strValuesFormat) & " / " & Val(e.Current(1)).ToString(m_strValuesFormat), 0, leftX + dblWID / 2, centerY - dblEndY, 0, 0)
                        vc.AddZoneRectangle(rect)
                        m_vcc.AddCaption(vc)
                    End If

                Catch lExc As Exception
                        ' ignore
                End Try
                j += 1
                leftX += xscale
            Loop
        Next

    End Sub

    ''' <summary>
    ''' Plots each item as a marker at its (X, Y) pair, using numeric scaling on both axes.
    ''' </summary>
    Private Sub m_DrawScatterGraph(ByVal r As Rectangle)
        Dim e As IEnumerator

        ' кол-во пар на экран
        If m_lngNumX = 0 Then Exit Sub

        ' get number of series
        Dim sc As Integer = UBound(m_arrSeries)

        ' центр
        Dim centerX As Long
        Dim centerY As Long
        ' centerX and centerY are rounded to Long; the middle terms cancel in the mappings below
        ' within that rounding, so a point lands near r.Left + (x - m_dblSeriesMinX) /
        ' m_dblSeriesRangeX * r.Width and the same distance scaled up from r.Bottom for Y.
        centerX = r.Left + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
        centerY = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
        Dim i, nCount As Integer
        For i = 0 To sc
            nCount = 0
            e = m_arrSeries(i).GetEnumerator
            Do While e.MoveNext
                Try
                    ' As in m_DrawHighLow, a non-array item stops all remaining drawing.
                    If Not IsArray(e.Current) Then Exit Sub
                    ' calculate coordinates
                    Dim dblX As Double = (e.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + centerX
                    Dim dblY As Double = centerY - ((e.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height _
                                    - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                    ' draw points
                    DrawPoint(dblX, dblY, i)
                    ' values
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption sits 15 pixels above the point and reads "x:y" in
                        ' m_strValuesFormat.
                        m_vcc.AddCaption(New ValueCaption(i, nCount, dblX, dblY - 15, CDbl(e.Current(0)).ToString(m_strValuesFormat) & ":" & CDbl(e.Current(1)).ToString(m_strValuesFormat), 0, dblX, dblY, 0, 0))
                    End If
                    ' nCount advances only after an item succeeds, so an item that throws shares
                    ' its index with the next one.
                    nCount += 1
                Catch lExc As Exception
                End Try
            Loop
        Next

    End Sub

    ''' <summary>
    ''' Plots markers whose X comes from a date and Y from a number, without connecting lines.
    ''' </summary>
    Private Sub m_DrawScatterDateTimeGraph(ByVal r As Rectangle)
        Dim e As IEnumerator
        Dim lTicks As Long

        ' lTicks is the X-axis span; an item's X is its tick offset from the minimum divided by
        ' this span times r.Width, so on an axis from one midnight to the next an item at 06:00
        ' lands a quarter of the way across.
        lTicks = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks

        ' кол-во пар на экран
        If m_lngNumX = 0 Then Exit Sub

        ' get number of series
        Dim sc As Integer = UBound(m_arrSeries)

        ' центр
        Dim centerY As Long
        centerY = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

        Dim i, nCount As Integer
        For i = 0 To sc
            e = m_arrSeries(i).GetEnumerator
            nCount = 0
            Do While e.MoveNext
                Try
                    If Not IsArray(e.Current) Then Exit Sub
                    ' draw point
                    If Not e.Current(1) Is Nothing Then
                        ' calculate coordinates
                        Dim dblX As Double = (e.Current(0).Ticks - m_XAxisMinDateTime.Ticks) / lTicks * r.Width + r.Left
                        ' Y is mapped as in m_DrawScatterGraph, with the middle offset cancelling
                        ' against centerY.
                        Dim dblY As Double = centerY - ((e.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                        DrawPoint(dblX, dblY, i)
                        If m_blnShowValues Or m_blnHotSpots Then
                            ' The caption is first built from the raw Y value and then given
                            ' "date:number" text in the hot-spot formats.
                            Dim vc As New ValueCaption(i, nCount, dblX, dblY - 15, e.Current(1), dblX, dblY)
                            vc.Caption = CDate(e.Current(0)).ToString(m_HotSpotDateTimeFormat) & ":" & CDbl(e.Current(1)).ToString(m_HotSpotNumericFormat)
                            m_vcc.AddCaption(vc)
                        End If
                    End If
                    ' Items with no Y value are not drawn but still take an index, keeping nCount
                    ' equal to the item's position in the series.
                    nCount += 1
                Catch lExc As Exception
                End Try
            Loop
        Next

    End Sub
    ''' <summary>
    ''' Joins each series' items in order with straight segments in the series color and line style,
    ''' then, when m_blnShowPoints is set, draws markers in a second pass so they sit on top of
    ''' every line.
    ''' </summary>
    Private Sub m_DrawLineDateTimeGraph(ByVal r As Rectangle)
        Dim e As IEnumerator
        Dim lTicks As Long
        Dim i As Long
        Dim centerY As Integer
        Dim dblX As Double
        Dim dblY As Double
        Dim pArr As Pen
        Dim lastx As Double
        Dim lasty As Double
        Dim sFormat As New StringFormat

        lTicks = m_XAxisMaxDateTime.Ticks - m_XAxisMinDateTime.Ticks

        ' количество пар на экран
        If m_lngNumX = 0 Then Exit Sub

        ' get number of series
        Dim sc As Long = UBound(m_arrSeries)

        ' центр
        centerY = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

        ' draw lines
        For i = 0 To sc
            Dim j As Integer = 0
            ' lasty = -1 marks that no previous point exists; the first point of a run copies
            ' itself into lastx and lasty, giving a zero-length segment.
            lasty = -1
            e = m_arrSeries(i).GetEnumerator
            Do While e.MoveNext
                Try
                    If IsArray(e.Current) Then
                        If Not e.Current(1) Is Nothing Then
                            dblX = (e.Current(0).Ticks - m_XAxisMinDateTime.Ticks) / lTicks * r.Width + r.Left
                            dblY = centerY - ((e.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                            If lasty = -1 Then
                                lasty = dblY
                                lastx = dblX
                            End If
                            ' create pen
                            pArr = New Pen(m_arrSeriesColor(i))
                            ' A new pen is built per segment from the series color, dash style and
                            ' width, and disposed right after drawing.
                            pArr.DashStyle = m_arrSeriesLineStyle(i).DashStyle
                            pArr.Width = m_arrSeriesLineStyle(i).Width
                            _g.DrawLine(pArr, CSng(lastx), CSng(lasty), CSng(dblX), CSng(dblY))
                            pArr.Dispose()
                            ' draw value
                            If (m_blnShowValues Or m_blnHotSpots) Then
                                Dim vc As ValueCaption
                                ' Screen Y grows downward, so lasty > dblY means the line rises
                                ' into this point and the caption goes 10 pixels above it;
                                ' otherwise it goes 15 pixels below.
                                If lasty > dblY Then
                                    vc = New ValueCaption(i, j, dblX, dblY - 10, e.Current(1), dblX, dblY)
                                Else
                                    vc = New ValueCaption(i, j, dblX, dblY + 15, e.Current(1), dblX, dblY)
                                End If
                                vc.Caption = CDate(e.Current(0)).ToString(m_HotSpotDateTimeFormat) & ":" & CDbl(e.Current(1)).ToString(m_HotSpotNumericFormat)
                                m_vcc.AddCaption(vc)
                            End If
                            lastx = dblX
                            lasty = dblY

                        Else
                            ' An item with no Y value breaks the line, so the next valid point
                            ' starts a new run instead of bridging the gap.
                            lasty = -1
                        End If
                    End If
                    ' j counts every item, gaps included, so caption indexes follow item
                    ' positions.
                    j += 1
                Catch lExc As Exception
                End Try
            Loop
        Next

        ' draw points
        If m_blnShowPoints Then
            For i = 0 To sc
                e = m_arrSeries(i).GetEnumerator
                Do While e.MoveNext
                    Try
                        If Not e.Current(1) Is Nothing Then
                        ' Uses the same mapping as the line pass so markers fall exactly on the
                        ' segment ends.
                        dblX = (e.Current(0).Ticks - m_XAxisMinDateTime.Ticks) / lTicks * r.Width + r.Left
                        dblY = centerY - ((e.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                        DrawPoint(dblX, dblY, i)
                        End If
                    Catch lExc As Exception
                    End Try
                Loop
            Next
        End If

    End Sub


End Class
