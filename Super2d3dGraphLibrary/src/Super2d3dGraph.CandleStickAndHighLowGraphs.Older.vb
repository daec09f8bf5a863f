' Draws three financial chart styles (candlesticks, high-low-close bars and high-low bars) into a
' given plot rectangle, one bar slot per X point and one side-by-side lane per series. All three
' share the same geometry: column width from m_lngNumX, bar width from the series count, and a
' "zero" baseline plus per-value heights from m_dblSeriesMinY, m_dblSeriesMiddleY and
' m_dblSeriesRangeY. Each series is enumerated point by point, and each point is an array of
' prices read by fixed index. When values or hot spots are enabled, every drawn bar also queues
' captions through m_vcc.AddCaption.
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl

#Region " Custom Draw Section "

    ''' <summary>
    ''' Each point is an array read as low (0), high (1), open (2) and close (3). When m_blnShadow
    ''' is set, a shadow pass runs first over the same geometry, so the later body pass paints on
    ''' top of the shadows.
    ''' </summary>
    Private Sub m_DrawCandleStick(ByVal r As Rectangle)

        Dim rectValues As Rectangle
        Dim col1 As Color
        Dim col2 As Color
        Dim col1B As Color
        Dim col2B As Color
        Dim strFmt As New StringFormat()
        Dim lngX As Long
        Dim objXs As IEnumerator
        Dim lngZero As Long
        Dim lngHigh As Long
        Dim lngLow As Long
        Dim lngOpen As Long
        Dim lngClose As Long
        Dim lngNumSeries As Long
        Dim dblColX As Single
        Dim dblBarWidth As Single
        Dim sngLeft As Single

        ' With no X points there is nothing to lay out, and this also prevents the column width
        ' from dividing by zero.
        If (m_lngNumX = 0) Then Exit Sub

        ' UBound gives the last index, not the count, so the number of series is lngNumSeries + 1
        ' wherever a count is needed below.
        lngNumSeries = UBound(m_arrSeries)
        dblColX = CSng(r.Width / m_lngNumX) ' column width size
        ' 75% of each column is shared among the series lanes, e.g. column 100 px with 2 series
        ' gives bars 37.5 px wide.
        dblBarWidth = CSng(dblColX * (0.75 / (lngNumSeries + 1)))

        ' Pixel y of the middle value. Example: Bottom 300, Height 200, middle 25, range 100 gives
        ' 300 - 50 = 250.
        lngZero = CLng(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) ' this is the "zero" region

        strFmt.Alignment = StringAlignment.Center
        strFmt.LineAlignment = StringAlignment.Center
        strFmt.FormatFlags = StringFormatFlags.NoWrap

        If (m_blnShadow = True) Then
            For lngX = 0 To lngNumSeries
                ' The 12.5% left margin plus the lane offset centres the 75% band, e.g. series 1
                ' with column 100 and bar 37.5 starts 50 px into its column.
                sngLeft = r.Left + (dblBarWidth * lngX) + (dblColX * 0.125)
                objXs = m_arrSeries(CInt(lngX)).GetEnumerator()
                While objXs.MoveNext()
                    Try
                        ' A non-array point ends the whole method, skipping the remaining series
                        ' and, in this pass, the body pass as well.
                        If (IsArray(objXs.Current) = False) Then Exit Sub
                        ' Close above open is an up cycle and gets a lightened series colour;
                        ' anything else, including equal prices, gets a darkened one.
                        If (objXs.Current(3) > objXs.Current(2)) Then ' Up cycle
                            Me.m_CalculateColorRamp(ControlPaint.Light(m_arrSeriesColor(CInt(lngX)), 0.2F), col1, col1B, col2, col2B, True)
                        Else
                            Me.m_CalculateColorRamp(ControlPaint.Dark(m_arrSeriesColor(CInt(lngX)), 0.2F), col1, col1B, col2, col2B, True)
                        End If

                        ' Height above lngZero: (v - min)/range*H minus middle/range*H, so lngZero
                        ' - height equals Bottom - (v - min)/range*H. With min 0, range 100, H
                        ' 200, middle 25, v 75 gives 150 - 50 = 100, drawn at y 150.
                        lngLow = CLng((((objXs.Current(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                        lngHigh = CLng((((objXs.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                        lngOpen = CLng((((objXs.Current(2) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                        lngClose = CLng((((objXs.Current(3) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                        ' readjust the offset
                        If (lngOpen > lngClose) Then
                            ' Open higher than close puts the rectangle top at the open price,
                            ' with height open minus close.
                            rectValues = New Rectangle(CInt(sngLeft), CInt(lngZero - lngOpen), CInt(dblBarWidth), CInt(lngOpen - lngClose))
                        Else
                            ' An unchanged price would produce a zero-height body, so close is
                            ' bumped by 1 px to keep a visible 1 px line.
                            If (lngOpen = lngClose) Then lngClose += 1
                            rectValues = New Rectangle(CInt(sngLeft), CInt(lngZero - lngClose), CInt(dblBarWidth), CInt(lngClose - lngOpen))
                        End If

                        ' Only col1 and col1B from the ramp are used for the shadow, matching the
                        ' body gradient colours below.
                        Me.m_DrawRectShadow(rectValues, col1, col1B)
                        sngLeft += dblColX
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString())
                        ' The column still advances after an error, so the points that follow stay
                        ' in their own columns.
                        sngLeft += dblColX
                    End Try
                End While
            Next
        End If
        ' Body pass, repeating the shadow pass geometry exactly so each body lands on its shadow.
        For lngX = 0 To lngNumSeries
            sngLeft = r.Left + (dblBarWidth * lngX) + (dblColX * 0.125)
            objXs = m_arrSeries(CInt(lngX)).GetEnumerator()
            While objXs.MoveNext()
                Try
                    If (IsArray(objXs.Current) = False) Then Exit Sub

                    If (objXs.Current(3) > objXs.Current(2)) Then ' Up cycle
                        Me.m_CalculateColorRamp(ControlPaint.Light(m_arrSeriesColor(CInt(lngX)), 0.2F), col1, col1B, col2, col2B, True)
                    Else
                        Me.m_CalculateColorRamp(ControlPaint.Dark(m_arrSeriesColor(CInt(lngX)), 0.2F), col1, col1B, col2, col2B, True)
                    End If

                    lngLow = CLng((((objXs.Current(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    lngHigh = CLng((((objXs.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    lngOpen = CLng((((objXs.Current(2) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    lngClose = CLng((((objXs.Current(3) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    ' readjust the offset
                    If (lngOpen > lngClose) Then
                        rectValues = New Rectangle(CInt(sngLeft), CInt(lngZero - lngOpen), CInt(dblBarWidth), CInt(lngOpen - lngClose))
                    Else
                        If (lngOpen = lngClose) Then lngClose += 1
                        rectValues = New Rectangle(CInt(sngLeft), CInt(lngZero - lngClose), CInt(dblBarWidth), CInt(lngClose - lngOpen))
                    End If

                    ' Draw Central Line
                    Using pnBlack As New Pen(Color.Black, 2), brBody As New LinearGradientBrush(rectValues, col1B, col1, LinearGradientMode.Vertical)
                        ' The wick spans low to high through the body centre and is drawn first,
                        ' so the filled body then covers its middle part.
                        _g.DrawLine(pnBlack, CInt(CSng(rectValues.Left + (rectValues.Width / 2))), CInt(CSng(lngZero - lngLow)), _
                                CInt(CSng(rectValues.Left + (rectValues.Width / 2))), CInt(CSng(lngZero - lngHigh)))
                        ' The vertical gradient runs from col1B at the top edge to col1 at the
                        ' bottom edge of the body.
                        _g.FillRectangle(brBody, rectValues)
                        _g.DrawRectangle(pnBlack, rectValues)
                    End Using
                    ' Captions are queued when either values are shown or hot spots are wanted,
                    ' because hot spots also rely on the caption entries.
                    If (m_blnShowValues Or m_blnHotSpots) Then
                        ' Inside style centres the caption in the body and passes the body
                        ' rectangle; the text is close minus open, e.g. open 40, close 55 gives
                        ' "15".
                        If (m_ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE) Then ' center
                            Call Me.m_vcc.AddCaption(New ValueCaption(CInt(rectValues.Left + (rectValues.Width / 2)), _
                                CInt(rectValues.Top + (rectValues.Height / 2)), rectValues, CStr(objXs.Current(3) - objXs.Current(2))))
                        ElseIf (objXs.Current(3) < objXs.Current(2)) Then ' Close < Open = Down cycle
                            ' For a down cycle the caption sits 10 px below the low end of the
                            ' wick, with its pointer at the close y.
                            Call Me.m_vcc.AddCaption( _
                                New ValueCaption(CInt(rectValues.Left + (rectValues.Width / 2)), _
                                 CInt(lngZero - lngLow + 10), _
                                 CStr(objXs.Current(3) - objXs.Current(2)), _
                                 CInt(rectValues.Left + (rectValues.Width / 2)), _
                                 CInt(lngZero - lngClose)))
                        Else ' Up cycle
                            ' For an up cycle or unchanged prices the caption sits 10 px above the
                            ' high end of the wick, again pointing at the close y.
                            Call Me.m_vcc.AddCaption( _
                                New ValueCaption(CInt(rectValues.Left + (rectValues.Width / 2)), _
                                 CInt(lngZero - lngHigh - 10), _
                                 CStr(objXs.Current(3) - objXs.Current(2)), _
                                 CInt(rectValues.Left + (rectValues.Width / 2)), _
                                 CInt(lngZero - lngClose)))
                        End If
                    End If
                    ' Move to the same lane in the next column.
                    sngLeft += dblColX
                Catch ex As Exception
                    MessageBox.Show(ex.ToString())
                    sngLeft += dblColX
                End Try
            End While
        Next
    End Sub

    ''' <summary>
    ''' Each point is an array read as low (0), high (1) and close (2), with no open price. Each
    ''' point is drawn as a vertical range line with a close tick to its right, using the same
    ''' column and lane layout as the candlesticks.
    ''' </summary>
    Private Sub m_DrawHighLowClose(ByVal r As Rectangle)
        Dim lngX As Long
        Dim objXs As IEnumerator
        Dim lngZero As Long
        Dim lngLow As Long
        Dim lngClose As Long
        Dim lngHigh As Long
        Dim lngNumSeries As Long
        Dim dblColX As Single
        Dim dblBarWidth As Single
        Dim sngLeft As Single
        Dim strFmt As New StringFormat()

        If (m_lngNumX = 0) Then Exit Sub

        lngNumSeries = UBound(m_arrSeries)
        dblColX = CSng(r.Width / m_lngNumX) ' column width size
        dblBarWidth = CSng(dblColX * (0.75 / (lngNumSeries + 1)))

        lngZero = CLng(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) ' this is the "zero" region

        strFmt.Alignment = StringAlignment.Center
        strFmt.LineAlignment = StringAlignment.Center
        strFmt.FormatFlags = StringFormatFlags.NoWrap

        For lngX = 0 To lngNumSeries
            sngLeft = r.Left + (dblBarWidth * lngX) + (dblColX * 0.125)
            objXs = m_arrSeries(CInt(lngX)).GetEnumerator()

            While objXs.MoveNext()
                Try
                    ' A non-array point ends drawing for all remaining points and series.
                    If (IsArray(objXs.Current) = False) Then Exit Sub
                    lngLow = CLng((((objXs.Current(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    lngHigh = CLng((((objXs.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    lngClose = CLng((((objXs.Current(2) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    Using pnSeries As New Pen(Me.m_arrSeriesColor(CInt(lngX)), 2)
                        ' The range line sits at the lane centre, from the low y up to the high y.
                        _g.DrawLine(pnSeries, CInt(sngLeft + (dblBarWidth / 2)), CInt(CSng(lngZero - lngLow)), CInt(sngLeft + (dblBarWidth / 2)), CInt(CSng(lngZero - lngHigh)))
                        ' The close tick starts at the lane centre and ends at two thirds of the
                        ' bar width, e.g. bar 30 px runs from +15 to +20.
                        _g.DrawLine(pnSeries, CInt(sngLeft + (dblBarWidth / 2)), CInt(CSng(lngZero - lngClose)), CInt(CSng(sngLeft + (dblBarWidth / 1.5))), CInt(CSng(lngZero - lngClose)))
                    End Using
                    If (m_blnShowValues Or m_blnHotSpots) Then
                        ' One caption per point, placed 10 px below the low end, showing the close
                        ' value and pointing at the close y.
                        Call Me.m_vcc.AddCaption(New ValueCaption(CInt(sngLeft + (dblBarWidth / 2)), CInt(lngZero - lngLow + 10), objXs.Current(2), CInt(sngLeft + (dblBarWidth / 2)), CInt(lngZero - lngClose)))
                    End If
                    sngLeft += dblColX
                Catch ex As Exception
                    MessageBox.Show(ex.ToString())
                End Try
            End While
        Next
    End Sub

    ''' <summary>
    ''' Each point is an array read as low (0) and high (1). Each point is drawn as a plain vertical
    ''' line in the series colour, with no body or tick.
    ''' </summary>
    Private Sub m_DrawHighLow(ByVal r As Rectangle)
        Dim lngX As Long
        Dim objXs As IEnumerator
        Dim lngZero As Long
        Dim lngLow As Long
        Dim lngHigh As Long
        Dim lngNumSeries As Long
        Dim dblColX As Single
        Dim dblBarWidth As Single
        Dim sngLeft As Single
        Dim pnVerticalLine As Pen
        Dim strFmt As New StringFormat()

        If (m_lngNumX = 0) Then Exit Sub

        lngNumSeries = UBound(m_arrSeries)
        dblColX = CSng(r.Width / m_lngNumX) ' column width size
        dblBarWidth = CSng(dblColX * (0.75 / (lngNumSeries + 1)))

        lngZero = CLng(r.Bottom - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)) ' this is the "zero" region

        ' PROPERTIES DASHED
        ' vertical line
        pnVerticalLine = New Pen(Color.Black)
        pnVerticalLine.DashStyle = DashStyle.Dot
        pnVerticalLine.Dispose()

        strFmt.Alignment = StringAlignment.Center
        strFmt.LineAlignment = StringAlignment.Center
        strFmt.FormatFlags = StringFormatFlags.NoWrap

        For lngX = 0 To lngNumSeries
            sngLeft = r.Left + (dblBarWidth * lngX) + (dblColX * 0.125)
            objXs = m_arrSeries(CInt(lngX)).GetEnumerator()
            While objXs.MoveNext()
                Try
                    ' A non-array point ends drawing for all remaining points and series.
                    If (IsArray(objXs.Current) = False) Then Exit Sub
                    lngLow = CLng((((objXs.Current(0) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    lngHigh = CLng((((objXs.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))
                    Using pnSeries As New Pen(Me.m_arrSeriesColor(CInt(lngX)), 2)
                        ' The line is 2 px wide at the lane centre, spanning the low y to the high
                        ' y.
                        _g.DrawLine(pnSeries, CInt(sngLeft + (dblBarWidth / 2)), CInt(CSng(lngZero - lngLow)), CInt(sngLeft + (dblBarWidth / 2)), CInt(CSng(lngZero - lngHigh)))
                    End Using
                    If (m_blnShowValues Or m_blnHotSpots) Then
                        ' Two captions per point: the high value 10 px above the top of the line,
                        ' and the low value 10 px below its bottom.
                        Call Me.m_vcc.AddCaption(New ValueCaption(CInt(sngLeft + (dblBarWidth / 2)), CInt(lngZero - lngHigh - 10), objXs.Current(1)))
                        Call Me.m_vcc.AddCaption(New ValueCaption(CInt(sngLeft + (dblBarWidth / 2)), CInt(lngZero - lngLow + 10), objXs.Current(0)))
                    End If
                    ' Move to the same lane in the next column.
                    sngLeft += dblColX
                Catch ex As Exception
                    MessageBox.Show(ex.ToString())
                End Try
            End While
        Next
    End Sub
#End Region

End Class
