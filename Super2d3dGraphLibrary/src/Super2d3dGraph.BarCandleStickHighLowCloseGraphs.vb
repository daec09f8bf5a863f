' Draws three chart types onto the shared graphics surface _g inside a given plotting rectangle:
' gradient bars, candlesticks and high-low-close marks. Each method splits the rectangle width
' into m_lngNumX equal slots, one per x position. Within each slot the series sit side by side.
' Values become pixel heights measured from a base line derived from m_dblSeriesMinY,
' m_dblSeriesMiddleY and m_dblSeriesRangeY. Bars and candlesticks can run a shadow pass before the
' fill pass, so every shadow lies beneath the fills. When values or hot spots are on, each drawn
' item adds a ValueCaption to m_vcc.
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ControlPaint
Imports System.Drawing.Imaging

Imports System.Drawing.Printing

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl

    'Data Arrays

    'Graph values

    'Basic Graph

    'Value Captions

    'Custom Graphics Processor

    'Bar Graph

    Private Sub m_DrawBarGraph(ByVal r As Rectangle)
        ' Draws one bar per item that is not Nothing. Here the outer loop variable lngValueI
        ' indexes the series, and intSeriesI counts items within that series. So lngValueI picks
        ' the colours, pens and offset inside a slot, while intSeriesI picks which slot the bar
        ' lands in.
        Dim clrStartBar As Color
        Dim clrEndBar As Color
        Dim clrStartBarShadow As Color
        Dim clrEndBarShadow As Color

        Dim sf As New StringFormat

        Dim dblBarLeft As Double
        Dim lngBarHeight As Long
        Dim rctBar As Rectangle

        Dim lngValueI As Long
        Dim intSeriesI As Long
        Dim lngNumSeries As Long

        Dim dblSeriesHalfGap As Double
        dblSeriesHalfGap = m_sngSeriesGap / 2

        ' With no x slots, the slot width below would be a division by zero, so nothing is drawn.
        If Me.m_lngNumX = 0 Then
            Exit Sub
        End If

        lngNumSeries = UBound(m_arrSeries)
        Dim dblWidthOfEachX As Double
        dblWidthOfEachX = r.Width / Me.m_lngNumX
        Dim dblWidthOfEachBar As Long
        ' Example: r.Width 400 and m_lngNumX 4 give 100 per slot; m_sngSeriesGap 0.2 with two
        ' series (UBound 1) gives 100 * 0.8 / 2 = 40. Because dblWidthOfEachBar is a Long, the
        ' width is rounded to whole pixels, and the next line keeps it at least 1.
        dblWidthOfEachBar = dblWidthOfEachX * ((1 - m_sngSeriesGap) / (lngNumSeries + 1))
        If dblWidthOfEachBar < 1 Then dblWidthOfEachBar = 1

        'Find the basepoint - this is where the Y axis crosses the x axis
        Dim lngBaseY As Long
        ' The base line is the pixel row where a value equals m_dblSeriesMinY +
        ' m_dblSeriesMiddleY. Example: bottom 300, height 200, middle 50 and range 200 give a base
        ' at 250.
        lngBaseY = r.Bottom - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        Dim err As Exception

        Dim vc As ValueCaption
        Dim err2 As Exception

        'Loop round for each series (outside the loop)
        'and for each item in that series (inside the loop)

        If (m_blnShadow) Then
            ' All shadows are drawn in a separate first pass, so the second pass paints every bar
            ' over them and no shadow overlaps a neighbouring bar.
            For lngValueI = 0 To lngNumSeries
                intSeriesI = 0
                For Each dblVValue As Object In m_arrSeries(lngValueI)
                    Try
                        If Not dblVValue Is Nothing Then

                            'Find out the colours
                            m_CalculateColorRampFromItem(lngValueI, intSeriesI, clrStartBar, clrEndBar, clrStartBarShadow, clrEndBarShadow, True, 0.2)

                            ' Left edge = series offset inside the slot + half the gap + slot
                            ' offset. With the numbers above, series 1 item 2 lands at r.Left + 40
                            ' + 10 + 200 = r.Left + 250, and the two bars of a slot fill its
                            ' middle 80 pixels.
                            dblBarLeft = (r.Left) + (dblWidthOfEachBar * lngValueI) + (dblWidthOfEachX * dblSeriesHalfGap) + (intSeriesI * dblWidthOfEachX)

                            'Now draw the shadow
                            lngBarHeight = (((dblVValue - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height)) - (((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height)))
                            ' The height works out to ((value - MinY - MiddleY) / RangeY) *
                            ' r.Height, rounded to a Long. With MinY -50, MiddleY 50, range 200
                            ' and height 200, a value of 100 gives 100 (up from the base) and a
                            ' value of -50 gives -50 (down from the base).
                            If lngBarHeight < 0 Then
                                ' A downward bar starts at the base row and extends by the
                                ' absolute height. The shadow colours are passed in reverse order
                                ' compared with upward bars.
                                rctBar = New Rectangle(CInt(dblBarLeft), lngBaseY, CInt(dblWidthOfEachBar), CInt(-lngBarHeight))
                                m_DrawRectShadow(rctBar, clrEndBarShadow, clrStartBarShadow)
                            Else
                                ' A zero-height item still gets a 1-pixel bar, so it stays
                                ' visible.
                                If lngBarHeight = 0 Then
                                    lngBarHeight = 1
                                End If

                                rctBar = New Rectangle(CInt(dblBarLeft), CInt(lngBaseY - lngBarHeight), CInt(dblWidthOfEachBar), CInt(lngBarHeight))
                                m_DrawRectShadow(rctBar, clrStartBarShadow, clrEndBarShadow)
                            End If
                        End If

                    Catch err
                    End Try
                    ' The item counter advances outside the Try and outside the Nothing check. An
                    ' empty or failing item therefore leaves its slot blank instead of shifting
                    ' later items one slot left.
                    intSeriesI += 1

                Next
            Next
        End If

        'Loop round for each series (outside the loop)
        'and for each item in that series (inside the loop)
        For lngValueI = 0 To lngNumSeries
            intSeriesI = 0
            For Each dblVValue As Object In m_arrSeries(lngValueI)


                Try
                    If Not dblVValue Is Nothing Then

                        'Find out the colours
                        m_CalculateColorRampFromItem(lngValueI, intSeriesI, clrStartBar, clrEndBar, clrStartBarShadow, clrEndBarShadow, True, 0.2)

                        ' Uses the same position formula as the shadow pass. Both must stay in
                        ' step, or the shadows drift away from their bars.
                        dblBarLeft = (r.Left) + (dblWidthOfEachBar * lngValueI) + (dblWidthOfEachX * dblSeriesHalfGap) + (intSeriesI * dblWidthOfEachX)

                        'Find out the top of the bar
                        lngBarHeight = (((dblVValue - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height)) - (((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height)))
                        ' Downward bars use the gradient with start and end swapped compared with
                        ' upward bars.
                        If lngBarHeight < 0 Then

                            rctBar = New Rectangle(CInt(dblBarLeft), lngBaseY, CInt(dblWidthOfEachBar), CInt(-lngBarHeight))
                            'Fill the rectangle
                            Using lgb As New LinearGradientBrush(rctBar, clrEndBar, clrStartBar, LinearGradientMode.Vertical)
                                _g.FillRectangle(lgb, rctBar)
                            End Using
                        Else

                            If lngBarHeight = 0 Then
                                lngBarHeight = 1
                            End If

                            rctBar = New Rectangle(CInt(dblBarLeft), CInt(lngBaseY - lngBarHeight), CInt(dblWidthOfEachBar), CInt(lngBarHeight))
                            'Fill the rectangle
                            If m_blnSeriesFillStyleSet Then
                                ' A custom fill style applies only to upward bars, and only when
                                ' the fill array has an entry for this series. Without such an
                                ' entry the bar gets no fill, only its border. Downward bars
                                ' always use the gradient.
                                If IsArray(Me.m_arrSeriesFillStyle) Then
                                    If UBound(Me.m_arrSeriesFillStyle) >= lngValueI Then
                                        _g.FillRectangle(m_arrSeriesFillStyle(lngValueI), rctBar)
                                    End If
                                End If
                            Else
                                Using lgb As New LinearGradientBrush(rctBar, clrStartBar, clrEndBar, LinearGradientMode.Vertical)
                                    _g.FillRectangle(lgb, rctBar)
                                End Using
                            End If
                        End If
                        'Draw the border
                        _g.DrawRectangle(m_arrSeriesBorderStyle(lngValueI), rctBar)

                        'Now draw value:
                        If m_blnShowValues Or m_blnHotSpots Then

                            ' For a downward bar, rctBar.Top is the base and Top - lngBarHeight is
                            ' its lower end, so the caption text goes 10 pixels below that end.
                            ' Upward bars put it 10 pixels above their top. In both cases the last
                            ' two arguments are the bar end itself.
                            If lngBarHeight < 0 Then
                                vc = New ValueCaption(lngValueI, intSeriesI, _
                                (rctBar.Left + (rctBar.Width / 2)), _
                                (rctBar.Top - lngBarHeight + 10), _
                                (dblVValue), _
                                (rctBar.Left + (rctBar.Width / 2)), _
                                rctBar.Top - lngBarHeight)
                            Else
                                vc = New ValueCaption(lngValueI, intSeriesI, _
                                (rctBar.Left + (rctBar.Width / 2)), _
                                (rctBar.Top - 10), _
                                (dblVValue), _
                                (rctBar.Left + (rctBar.Width / 2)), _
                                rctBar.Top)

                            End If


                            ' The bar rectangle is registered as the caption's zone. This sits in
                            ' the same Try as the border drawing, so an exception there for this
                            ' item also skips its caption.
                            vc.AddZoneRectangle(rctBar)
                            m_vcc.AddCaption(vc)
                        End If
                    End If

                Catch err2

                End Try
                intSeriesI += 1
            Next
        Next

    End Sub

    ''' <summary>
    ''' Draws candlesticks, where each item must be an array read at indices 0 to 3. The box spans
    ''' the rows of values 2 and 3, and a black stick joins the rows of values 0 and 1. The colour
    ''' is lighter when value 3 exceeds value 2 and darker otherwise. Any item that is not an array
    ''' ends the whole method.
    ''' </summary>
    Private Sub m_DrawCandleStick(ByVal r As Rectangle)
        Dim clrStartBar As Color
        Dim clrEndBar As Color
        Dim clrStartBarShadow As Color
        Dim clrEndBarShadow As Color

        Dim sf As New StringFormat

        Dim dblFirstClose As Long
        Dim dblFirstOpen As Long
        Dim dblFirstLow As Long
        Dim dblFirstHigh As Long
        Dim dblWidthOfEachBar As Double
        Dim rctBar As Rectangle
        Dim lngBaseY As Long
        Dim intMaxSeriesI As Integer

        Dim dblPosX As Double
        Dim intValueI As Integer
        Dim intSeriesI As Integer

        If Me.m_lngNumX = 0 Then
            Exit Sub
        End If

        intMaxSeriesI = UBound(m_arrSeries)
        Dim dblWidthOfEachX As Double
        dblWidthOfEachX = r.Width / Me.m_lngNumX
        ' Example: slot width 80 with two series gives 80 * 0.75 / 2 = 30. The slot margin of
        ' 0.125 * 80 = 10 leaves series 0 at 10 to 40 and series 1 at 40 to 70, with 10 to spare
        ' on the right. The width stays a Double, and Max keeps it at least 1.
        dblWidthOfEachBar = dblWidthOfEachX * (0.75 / (intMaxSeriesI + 1))
        dblWidthOfEachBar = Max(dblWidthOfEachBar, 1)

        'Find the basepoint - this is where the Y axis crosses the x axis
        lngBaseY = r.Bottom - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        Dim err As Exception

        Dim vc As ValueCaption
        Dim err2 As Exception

        If (m_blnShadow) Then
            For intSeriesI = 0 To intMaxSeriesI
                dblPosX = (r.Left) + (dblWidthOfEachBar * intSeriesI) + (dblWidthOfEachX * 0.125)

                For Each dblVValue As Object In m_arrSeries(intSeriesI)
                    Try
                        ' This Exit Sub leaves the method during the shadow pass, so no box or
                        ' stick is drawn at all.
                        If Not IsArray(dblVValue) Then
                            Exit Sub
                        End If

                        If (dblVValue(3) > dblVValue(2)) Then
                            m_CalculateColorRampFromColor(Light(m_arrSeriesColor(intSeriesI), 0.2), clrStartBar, clrEndBar, clrStartBarShadow, clrEndBarShadow, True)
                        Else
                            m_CalculateColorRampFromColor(Dark(m_arrSeriesColor(intSeriesI), 0.2), clrStartBar, clrEndBar, clrStartBarShadow, clrEndBarShadow, True)
                        End If

                        ' Rows are measured from the base exactly as in the bar graph. They are
                        ' stored in Long variables, so each is rounded to whole pixels.
                        dblFirstClose = ((dblVValue(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                        dblFirstOpen = ((dblVValue(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                        dblFirstLow = ((dblVValue(2) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                        dblFirstHigh = ((dblVValue(3) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))


                        ' The box runs between the rows of values 2 and 3, whichever is higher.
                        ' Example: scaled 60 and 40 give a top at base - 60 and a height of 20.
                        ' When they are equal, the upper row is raised by 1 so the box is 1 pixel
                        ' tall.
                        If dblFirstLow > dblFirstHigh Then
                            rctBar = New Rectangle(CInt(dblPosX), CInt(lngBaseY - dblFirstLow), CInt(dblWidthOfEachBar), CInt(dblFirstLow - dblFirstHigh))
                        Else
                            If dblFirstLow = dblFirstHigh Then
                                dblFirstHigh = dblFirstHigh + 1
                            End If
                            rctBar = New Rectangle(CInt(dblPosX), CInt(lngBaseY - dblFirstHigh), CInt(dblWidthOfEachBar), CInt(dblFirstHigh - dblFirstLow))
                        End If
                        m_DrawRectShadow(rctBar, clrStartBarShadow, clrEndBarShadow)

                    Catch err
                    End Try
                    ' Moves one slot to the right per item, even when the item threw.
                    dblPosX = dblPosX + (dblWidthOfEachX)
                Next
            Next
        End If

        For intSeriesI = 0 To intMaxSeriesI
            dblPosX = (r.Left) + (dblWidthOfEachBar * intSeriesI) + (dblWidthOfEachX * 0.125)

            intValueI = 0
            For Each dblVValue As Object In m_arrSeries(intSeriesI)
                Try
                    If Not IsArray(dblVValue) Then
                        Exit Sub
                    End If

                    If (dblVValue(3) > dblVValue(2)) Then
                        m_CalculateColorRampFromColor(Light(m_arrSeriesColor(intSeriesI), 0.2), clrStartBar, clrEndBar, clrStartBarShadow, clrEndBarShadow, True)
                    Else
                        m_CalculateColorRampFromColor(Dark(m_arrSeriesColor(intSeriesI), 0.2), clrStartBar, clrEndBar, clrStartBarShadow, clrEndBarShadow, True)
                    End If

                    dblFirstClose = ((dblVValue(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                    dblFirstOpen = ((dblVValue(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                    dblFirstLow = ((dblVValue(2) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                    dblFirstHigh = ((dblVValue(3) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))

                    If dblFirstLow > dblFirstHigh Then
                        rctBar = New Rectangle(CInt(dblPosX), CInt(lngBaseY - dblFirstLow), CInt(dblWidthOfEachBar), CInt(dblFirstLow - dblFirstHigh))
                    Else
                        If dblFirstLow = dblFirstHigh Then
                            dblFirstHigh = dblFirstHigh + 1
                        End If
                        rctBar = New Rectangle(CInt(dblPosX), CInt(lngBaseY - dblFirstHigh), CInt(dblWidthOfEachBar), CInt(dblFirstHigh - dblFirstLow))
                    End If

                    ' The stick is drawn before the box is filled. The fill therefore covers the
                    ' part of the stick inside the box, and only the parts outside the box stay
                    ' visible.
                    Using pnStick As New System.Drawing.Pen(Color.Black, 2)
                        _g.DrawLine(pnStick, CSng(rctBar.Left + (rctBar.Width / 2)), CSng(lngBaseY - dblFirstClose), CSng(rctBar.Left + (rctBar.Width / 2)), CSng(lngBaseY - dblFirstOpen))
                    End Using

                    Using lgb As New LinearGradientBrush(rctBar, clrEndBar, clrStartBar, LinearGradientMode.Vertical)
                        _g.FillRectangle(lgb, rctBar)
                    End Using

                    'Draw the border
                    _g.DrawRectangle(m_arrSeriesBorderStyle(intSeriesI), rctBar)

                    'Now draw value:
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' With the inside style, the caption is centred in the box and uses the
                        ' five-argument constructor, which has no separate anchor point. The value
                        ' shown is the difference of values 3 and 2, not a single value.
                        If m_ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                            vc = New ValueCaption(intSeriesI, intValueI, CSng(rctBar.Left + (rctBar.Width / 2)), CSng(rctBar.Top + (rctBar.Height / 2)), CSng(dblVValue(3) - dblVValue(2)))
                        Else
                            ' Otherwise, when value 3 is below value 2, the text sits 10 pixels
                            ' below the row of value 0; else it sits 10 pixels above the row of
                            ' value 1. The anchor is at the row of value 3.
                            If dblVValue(3) < dblVValue(2) Then
                                vc = New ValueCaption(intSeriesI, intValueI, rctBar.Left + (rctBar.Width / 2), lngBaseY - dblFirstClose + 10, dblVValue(3) - dblVValue(2), rctBar.Left + (rctBar.Width / 2), lngBaseY - dblFirstHigh)
                            Else
                                vc = New ValueCaption(intSeriesI, intValueI, rctBar.Left + (rctBar.Width / 2), lngBaseY - dblFirstOpen - 10, dblVValue(3) - dblVValue(2), rctBar.Left + (rctBar.Width / 2), lngBaseY - dblFirstHigh)
                            End If
                        End If

                        vc.AddZoneRectangle(rctBar)
                        m_vcc.AddCaption(vc)
                    End If
                Catch err2
                End Try
                ' Both counters advance outside the Try, so a failing item still uses up its slot.
                intValueI += 1
                dblPosX = dblPosX + (dblWidthOfEachX)

            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws high-low-close marks with no shadow pass. Each item gives a vertical line between the
    ''' rows of values 0 and 1 at the bar centre, and a short tick at the row of value 2. It uses
    ''' the same slot layout as the candlesticks, and a non-array item again ends the whole method.
    ''' </summary>
    Private Sub m_DrawHighLowClose(ByVal r As Rectangle)
        Dim sf As New StringFormat

        Dim dblFirstClose As Long
        Dim dblFirstOpen As Long
        Dim dblFirstLow As Long
        Dim dblWidthOfEachBar As Double
        Dim lngBaseY As Long
        Dim intMaxSeriesI As Long

        Dim dblPosX As Double
        Dim intValueI As Integer
        Dim intSeriesI As Long

        If Me.m_lngNumX = 0 Then
            Exit Sub
        End If

        intMaxSeriesI = UBound(m_arrSeries)
        Dim dblWidthOfEachX As Double
        dblWidthOfEachX = r.Width / Me.m_lngNumX
        ' Unlike the candlesticks, the width is not held at 1 or more, so very narrow slots give
        ' fractional widths below a pixel.
        dblWidthOfEachBar = dblWidthOfEachX * (0.75 / (intMaxSeriesI + 1))

        'Find the basepoint - this is where the Y axis crosses the x axis
        lngBaseY = r.Bottom - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        For intSeriesI = 0 To intMaxSeriesI
            dblPosX = (r.Left) + (dblWidthOfEachBar * intSeriesI) + (dblWidthOfEachX * 0.125)

            intValueI = 0
            For Each dblVValue As Object In m_arrSeries(intSeriesI)
                Try
                    If Not IsArray(dblVValue) Then
                        Exit Sub
                    End If

                    dblFirstClose = ((dblVValue(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                    dblFirstOpen = ((dblVValue(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))
                    dblFirstLow = ((dblVValue(2) - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height))

                    ' The tick runs from the centre to dblPosX + width / 1.5, which is width / 6
                    ' right of the centre. Example: width 30 puts the centre at +15 and the tick's
                    ' end at +20.
                    Using pnLine As New System.Drawing.Pen(m_arrSeriesColor(intSeriesI), 2)
                        _g.DrawLine(pnLine, CSng(dblPosX + (dblWidthOfEachBar / 2)), CSng(lngBaseY - dblFirstClose), CSng(dblPosX + (dblWidthOfEachBar / 2)), CSng(lngBaseY - dblFirstOpen))
                        _g.DrawLine(pnLine, CSng((dblPosX + (dblWidthOfEachBar / 2))), CSng(lngBaseY - dblFirstLow), CSng(dblPosX + (dblWidthOfEachBar / 1.5)), CSng(lngBaseY - dblFirstLow))
                    End Using

                    If m_blnShowValues Or m_blnHotSpots Then

                        ' The caption text is value 2 as a string, placed 10 pixels below the row
                        ' of value 0 and anchored at the row of value 2. No zone rectangle is
                        ' added here, unlike the other two charts.
                        m_vcc.AddCaption(New ValueCaption(intSeriesI, intValueI, _
                            (dblPosX + (dblWidthOfEachBar / 2)), _
                            (lngBaseY - dblFirstClose + 10), CStr(dblVValue(2)), _
                            (dblPosX + (dblWidthOfEachBar / 2)), _
                            lngBaseY - dblFirstLow))


                    End If

                Catch err As Exception
                    ' Here a failing item is written to the debug output and drawing moves on to
                    ' the next item. The other charts skip a failing item without any message.
                    System.Diagnostics.Debug.WriteLine(err.ToString)
                End Try
                ' Both counters advance after the Try, so an item that failed and was logged still
                ' uses up its slot.
                intValueI += 1
                dblPosX = dblPosX + (dblWidthOfEachX)
            Next
        Next

    End Sub


End Class
