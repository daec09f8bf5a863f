' Draws two pie-style charts for the control onto the shared _g surface: a flat doughnut built
' from the first series, and a stack of 3D pies with one pie for each series. Both convert each
' item's absolute value into an angle, taking its share of the series' range sum out of 360
' degrees. A highlighted item is pushed out along its mid angle by 10% of the pie size. When
' values or hot spots are enabled, each drawn slice registers a ValueCaption with m_vcc,
' positioned according to m_ValuesLocationStyle. The doughnut paints an optional translucent
' shadow ring and then the real ring, while the 3D pie repaints every series layer by layer from
' the bottom of its depth up to its top face.
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

    ''' <summary>
    ''' Draws ring segments from series 0 only, centred in the largest square that fits r, with a
    ''' round hole of radius m_intHoleSize pixels regardless of the chart size.
    ''' </summary>
    Private Sub m_DrawDoughnutGraph(ByVal r As Rectangle)

        Dim f1 As New StringFormat
        ' With no X items there is nothing to draw, so neither pass runs and no captions are
        ' added.
        If m_lngNumX = 0 Then Exit Sub
        f1.Alignment = StringAlignment.Center
        f1.LineAlignment = StringAlignment.Center

        Dim r1, rc, rd As Rectangle
        Dim shadowColor As Color
        Dim shadowColorD As Color
        Dim numDef As Single
        Dim st As Single
        Dim sweep As Single

        Dim shadowColor2 As Color
        Dim shadowColorD2 As Color

        ' Example: r of 300x200 at (0,0) gives r1 of 200x200 at (50,0), so the ring stays
        ' circular.
        If r.Width > r.Height Then
            r1 = New Rectangle(r.Left + r.Width / 2 - (r.Height) / 2, r.Top, r.Height, r.Height)
        Else
            r1 = New Rectangle(r.Left, r.Top + r.Height / 2 - (r.Width) / 2, r.Width, r.Width)
        End If

        Dim i As Long
        'Apply offset to account for highlighting
        For i = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(i) <> "" Then
                Exit For
            End If
        Next
        ' i is reused here, first as the loop index that found a highlight and then as the inset
        ' in pixels, so that exploded slices still fit inside r.
        If i <= UBound(m_arrItemsHighlight) Then
            ' Example: a 200 px square gives i = 20, moving r1 in by 10 px on each side and making
            ' it 180 px wide.
            i = r1.Width * 0.1
            r1 = New Rectangle(r1.Left + i / 2, r1.Top + i / 2, r1.Width - i, r1.Height - i)
        End If

        ' The shadow ring sits 5 px right of and 5 px above the real ring.
        rc = New Rectangle(r1.Left + 5, r1.Top - 5, r1.Width, r1.Height)
        ' numDef is the width of the widest caption the chart can produce (the maximum Y value
        ' plus " (100%)"). It is the threshold for fitting captions inside a slice and the gap
        ' used by smart placement.
        Dim rr As SizeF = _g.MeasureString(m_dblSeriesMaxY.ToString(m_strValuesFormat) + " (100%)", m_ValuesFont)
        numDef = rr.Width

        ' The shadow pass repeats the slice geometry with alpha-100 colours on rc. st starts at
        ' its default of 0 here and is reset before the main pass.
        If m_blnShadow = True Then
            i = 0
            For Each o As Object In CType(m_arrSeries(0), ArrayList)
                Try
                    sweep = 0
                    If i <= UBound(m_arrSeriesColor) Then
                        If m_blnSolidColor Then
                            shadowColor = m_arrSeriesColor(i)
                            shadowColorD = shadowColor
                        Else
                            ' Without solid colour, each slice gets a vertical gradient running
                            ' from a darker to a lighter version of its series colour.
                            shadowColor = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
                            shadowColorD = ControlPaint.Light(m_arrSeriesColor(i), 0.2)
                        End If
                        ' The alpha-100 copies fill the shadow and later form the slice outline
                        ' pen.
                        shadowColor2 = Color.FromArgb(100, shadowColor.R, shadowColor.G, shadowColor.B)
                        shadowColorD2 = Color.FromArgb(100, shadowColorD.R, shadowColorD.G, shadowColorD.B)
                    End If
                    ' Example: with a range sum of 180, a value of -30 gives a sweep of 60
                    ' degrees, because the sign is dropped.
                    sweep = CSng(Math.Abs(o) * 360.0F / m_dblSeriesRangeSumY(0))
                    ' rd keeps the unshifted rectangle so an exploded slice's offset does not
                    ' carry over to the next slice.
                    rd = rc
                    If UBound(m_arrItemsHighlight) >= i Then
                        If m_arrItemsHighlight(i) <> "" Then
                            ' The mid angle in radians decides the push direction. Example: st 0
                            ' and sweep 90 give 45 degrees, which moves a 180 px ring about 13 px
                            ' right and 13 px down.
                            Dim plWi As Double = (st + (sweep / 2)) * Math.PI / 180
                            rc.Offset(Math.Cos(plWi) * rc.Width * 0.1, Math.Sin(plWi) * rc.Height * 0.1)
                        End If
                    End If
                    Dim g As New Drawing2D.GraphicsPath
                    g.AddArc(rc, st, sweep)
                    ' The hole rectangle is centred on the possibly shifted rc, so an exploded
                    ' slice's hole moves with it.
                    Dim rh As New Rectangle(rc.Left + rc.Width / 2 - m_intHoleSize, rc.Top + rc.Height / 2 - m_intHoleSize, m_intHoleSize * 2, m_intHoleSize * 2)
                    ' The inner arc runs backwards from the slice end to its start, so CloseFigure
                    ' joins both arcs into one ring segment.
                    g.AddArc(rh, st + sweep, -sweep)
                    g.CloseFigure()
                    Dim br0 As New Drawing2D.LinearGradientBrush(rc, shadowColor2, shadowColorD2, Drawing2D.LinearGradientMode.Vertical)
                    _g.g.FillPath(br0, g)
                    br0.Dispose()
                    g.Dispose()
                    rc = rd
                    st += sweep
                    i += 1
                Catch ex As Exception
                    st += sweep
                    i += 1
                End Try
            Next
        End If
        ' Resetting st and i makes the main pass start again at angle 0 with the first colour and
        ' legend entry.
        i = 0
        st = 0
        For Each o As Object In m_arrSeries(0)
            Try
                sweep = 0
                If i <= UBound(m_arrSeriesColor) Then
                    If m_blnSolidColor Then
                        shadowColor = m_arrSeriesColor(i)
                        shadowColorD = shadowColor
                    Else
                        shadowColor = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
                        shadowColorD = ControlPaint.Light(m_arrSeriesColor(i), 0.2)
                    End If
                    shadowColor2 = Color.FromArgb(100, shadowColor.R, shadowColor.G, shadowColor.B)
                    shadowColorD2 = Color.FromArgb(100, shadowColorD.R, shadowColorD.G, shadowColorD.B)
                End If

                rd = r1
                sweep = CSng(Math.Abs(o) * 360.0F / m_dblSeriesRangeSumY(0))
                ' Slices under 1 degree are neither drawn nor captioned, but their sweep is still
                ' added to st below, so later slices keep their true angles.
                If sweep >= 1 Then
                    If UBound(m_arrItemsHighlight) >= i Then
                        If m_arrItemsHighlight(i) <> "" Then
                            Dim plWi As Double = (st + (sweep / 2)) * Math.PI / 180
                            r1.Offset(Math.Cos(plWi) * r1.Width * 0.1, Math.Sin(plWi) * r1.Height * 0.1)
                        End If
                    End If
                    Dim g As New Drawing2D.GraphicsPath
                    g.AddArc(r1, st, sweep)
                    Dim rh As New Rectangle(r1.Left + r1.Width / 2 - m_intHoleSize, r1.Top + r1.Height / 2 - m_intHoleSize, m_intHoleSize * 2, m_intHoleSize * 2)
                    g.AddArc(rh, st + sweep, -sweep)
                    g.CloseFigure()
                    ' The main fill uses the opaque gradient across the slice's own, possibly
                    ' shifted, rectangle.
                    Dim br2 As New Drawing2D.LinearGradientBrush(r1, shadowColor, shadowColorD, Drawing2D.LinearGradientMode.Vertical)
                    _g.g.FillPath(br2, g)
                    Dim pe As New Pen(shadowColor2)
                    _g.g.DrawPath(pe, g)
                    pe.Dispose()
                    br2.Dispose()


                    ' r1 is restored before caption positions are computed, so captions of
                    ' exploded slices are placed from the unshifted centre, while the zone path g
                    ' keeps the shifted shape.
                    r1 = rd
                    If m_blnShowValues Or m_blnHotSpots Then
                        Dim cap As String
                        If UBound(m_arrItemsLegend) >= i Then
                            cap = m_arrItemsLegend(i)
                        Else
                            cap = "Item " & (i + 1)
                        End If
                        ' The percentage comes from the sweep: a sweep of 90 becomes 25, formatted
                        ' with m_strValuesFormat.
                        cap += " (" & (sweep * 100 / 360).ToString(m_strValuesFormat) & "%)"

                        ' pla and plh hold the x positions of the slice's start and end edges on
                        ' the rim. Their difference is the horizontal width the slice spans at the
                        ' rim.
                        Dim pla As Double = Math.Cos((st) * Math.PI / 180) * (r1.Width / 2)
                        Dim plh As Integer = Math.Cos((st + sweep) * Math.PI / 180) * (r1.Width / 2)

                        ' Example: st 0 and sweep 90 on a 200 px ring give x values of 100 and 0,
                        ' so plh is 100.
                        plh = Math.Abs(Math.Max(plh, pla) - Math.Min(plh, pla))


                        ' pla and plav are reused as the x and y offsets, from the centre, of the
                        ' rim point at the slice's mid angle.
                        pla = Math.Cos((st + sweep / 2) * Math.PI / 180) * (r1.Width / 2)
                        Dim plav As Double = Math.Sin((st + sweep / 2) * Math.PI / 180) * (r1.Height / 2)

                        Dim pl As ValueCaption = Nothing
                        Select Case m_ValuesLocationStyle
                            ' Inside style places the caption at 70% of the radius when the slice
                            ' is wider than numDef. Otherwise the caption goes on the rim, with
                            ' its second point at 90% of the radius.
                            Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                                'Default all to inside the pie caption
                                If plh > numDef Then
                                    pl = New ValueCaption(0, i, pla * 0.7 + r1.Left + r1.Width / 2, plav * 0.7 + r1.Top + r1.Height / 2, cap, sweep, (pla * 0.7) + r1.Left + r1.Width / 2, (plav * 0.7) + r1.Top + r1.Height / 2)
                                Else
                                    pl = New ValueCaption(0, i, pla + r1.Left + r1.Width / 2, plav + r1.Top + r1.Height / 2, cap, sweep, (pla * 0.9) + r1.Left + r1.Width / 2, (plav * 0.9) + r1.Top + r1.Height / 2)
                                End If
                            ' Default style puts the caption on the rim at the mid angle and
                            ' passes no second point.
                            Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                                Dim ix As Integer = 0
                                pl = New ValueCaption(ix, i, pla + r1.Left + r1.Width / 2, plav + r1.Top + r1.Height / 2, cap, sweep)
                            ' Smart placement puts right-half captions numDef beyond the ring's
                            ' right edge and left-half ones numDef before its left edge, at 90% of
                            ' the mid-angle height.
                            Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                                If pla > 0 Then
                                    pl = New ValueCaption(0, i, r1.Left + r1.Width + numDef, plav * 0.9 + r1.Top + r1.Height / 2, cap, sweep, (pla * 0.9) + r1.Left + r1.Width / 2, (plav * 0.9) + r1.Top + r1.Height / 2, 0, 1.0)
                                Else
                                    pl = New ValueCaption(0, i, r1.Left - numDef, plav * 0.9 + r1.Top + r1.Height / 2, cap, sweep, (pla * 0.9) + r1.Left + r1.Width / 2, (plav * 0.9) + r1.Top + r1.Height / 2, 0, -1.0)
                                End If
                        End Select
                        ' The path g is handed to the caption as its zone rather than disposed. It
                        ' is disposed here only when no caption is built.
                        pl.AddZonePath(g)
                        m_vcc.AddCaption(pl)
                    Else
                        g.Dispose()
                    End If
                End If
                ' st and i advance here, and also in the Catch, so a slice that throws keeps
                ' later slices on their own colour and legend entry. A slice whose value
                ' fails conversion leaves sweep at 0 and uses no angle.
                st += sweep
                i += 1

            Catch ex As Exception
                ' The exception is only written to debug output. Drawing goes on with the next
                ' slice.
                System.Diagnostics.Debug.WriteLine(ex.ToString())
                st += sweep
                i += 1
            End Try
        Next


    End Sub

    ''' <summary>
    ''' Draws one tilted pie for each series, each pie a stack of m_intDepth + 1 filled layers.
    ''' Slices start at 90 degrees and run in the negative angle direction.
    ''' </summary>
    Private Sub m_DrawPieGraph3d(ByVal r As Rectangle)
        Dim bHasHighlightItems As Boolean
        Dim f1 As New StringFormat
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        ' With no X items the method returns before drawing and adds no captions.
        If m_lngNumX = 0 Then Exit Sub
        Dim plx As Long
        For plx = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(plx) <> "" Then
                bHasHighlightItems = True
                Exit For
            End If
        Next

        ' Height is reserved for the depth of every series. Example: with 3 series and a depth of
        ' 10, a 300 px tall r keeps 270 px.
        r = New Rectangle(r.Left, r.Top, r.Width, r.Height - m_intDepth * m_arrSeries.Length)
        If bHasHighlightItems Then
            ' When any item is highlighted, r is inset by 10% of its smaller side to leave room
            ' for exploded slices.
            plx = Math.Min(r.Width, r.Height) * 0.1
            r = New Rectangle(r.Left + plx / 2, r.Top + plx / 2, r.Width - plx, r.Height - plx)
        End If



        f1.Alignment = StringAlignment.Center
        f1.LineAlignment = StringAlignment.Center

        Dim plw As Double
        ' plw is the widest possible caption width. It is the fit threshold and the side gap in
        ' the caption cases below.
        Dim rr As SizeF = _g.MeasureString(m_dblSeriesMaxY.ToString(m_strValuesFormat) + " (100%)", m_ValuesFont)
        plw = rr.Width

        Dim rd As Rectangle
        Dim z As Integer

        For z = 0 To m_arrSeries.Length - 1
            ' Each later series is narrower by m_sngSlantX and shorter by m_intDepth and is
            ' shifted. Example: height 200, slant X 20, slant Y 60, depth 10 give series 1 a width
            ' of 180 and a height of 130.
            Dim r1 As New Rectangle(r.Left + (r.Width / 2) - (r.Height / 2) + (m_sngSlantX * z / 2), r.Top + (m_sngSlantY / 2) - (m_sngSlantY * z / 2) + (m_sngSlantX * z / 2), r.Height - (m_sngSlantX * z), r.Height - m_sngSlantY - m_intDepth * z)
            ' Layers are painted from plq = m_intDepth down to 0, so each higher layer covers the
            ' one below it and layer 0 ends as the top face.
            For plq As Integer = m_intDepth To 0 Step -1
                Dim i As Long
                i = 0
                Dim shadowColor As Color
                Dim shadowColorD As Color

                Dim st As Single
                Dim sweep As Single
                Dim shadowColor2 As Color
                Dim shadowColorD2 As Color

                ' st restarts at 90 on every layer, so all layers of a series share the same slice
                ' angles.
                st = 90
                For Each o As Object In m_arrSeries(z)
                    Try
                        sweep = 0
                        If i <= UBound(m_arrSeriesColor) Then
                            ' Within the top quarter of m_sngSlantY the ramp factor falls towards
                            ' 0. Example: slant Y 60 gives a limit of 15, so plq 5 uses about
                            ' 0.067 and plq 0 uses 0. A slant Y of 0 never meets the condition.
                            If plq < m_sngSlantY * 0.25 Then
                                m_CalculateColorRampFromItem(z, i, shadowColor2, shadowColorD2, shadowColor, shadowColorD, False, 0.2 - (0.2 * (m_sngSlantY * 0.25 - plq) / (m_sngSlantY * 0.25)))

                            Else
                                m_CalculateColorRampFromItem(z, i, shadowColor2, shadowColorD2, shadowColor, shadowColorD, False, 0.2)
                            End If
                        End If
                        ' The angle uses this series' own range sum, so each stacked pie covers a
                        ' full circle.
                        sweep = CSng(Math.Abs(o) * 360.0F / m_dblSeriesRangeSumY(z))
                        Dim plz As Single = st

                        gp.Reset()
                        gp.StartFigure()
                        rd = New Rectangle(r1.Left, r1.Top, r1.Width, r1.Height)
                        If UBound(m_arrItemsHighlight) >= i Then
                            If m_arrItemsHighlight(i) <> "" Then
                                Dim plWi As Double = (st - (sweep / 2)) * Math.PI / 180
                                rd.Offset(Math.Cos(plWi) * rd.Width * 0.1, Math.Sin(plWi) * rd.Height * 0.1)
                            End If
                        End If
                        gp.AddArc(rd, plz, -sweep)

                        ' Each layer's rectangle is moved down by plq pixels. Stacking these
                        ' copies draws the pie's side wall.
                        rd = New Rectangle(r1.Left, r1.Top + plq, r1.Width, r1.Height)
                        If UBound(m_arrItemsHighlight) >= i Then
                            If m_arrItemsHighlight(i) <> "" Then
                                Dim plWi As Double = (st - (sweep / 2)) * Math.PI / 180
                                rd.Offset(Math.Cos(plWi) * rd.Width * 0.1, Math.Sin(plWi) * rd.Height * 0.1)
                            End If
                        End If
                        ' Lower layers fill with the third and fourth colours from the ramp, and
                        ' the top face uses the first two.
                        If plq > 0 Then
                            Using brs As New Drawing2D.LinearGradientBrush(rd, shadowColor, shadowColorD, Drawing2D.LinearGradientMode.Vertical)
                                _g.g.FillPie(brs, rd, plz, -sweep)
                            End Using
                        Else
                            Using brt As New Drawing2D.LinearGradientBrush(rd, shadowColor2, shadowColorD2, Drawing2D.LinearGradientMode.Vertical)
                                _g.g.FillPie(brt, rd, plz, -sweep)
                            End Using
                        End If


                        ' Borders and captions are added once per slice, on the top layer only,
                        ' and only when m_intDepth is above 0.
                        If plq <> m_intDepth AndAlso plq = 0 Then
                            If m_blnShowValues Or m_blnHotSpots Then

                                ' The slice border is skipped when the border pen's colour is
                                ' Transparent.
                                If m_PieBorderStyle.Color <> Color.Transparent Then
                                    _g.g.DrawPie(m_PieBorderStyle, rd, plz, -sweep)
                                End If

                                Dim cap As String
                                ' plxrt is the horizontal width between the slice's start and end
                                ' points on the rim. It decides whether an inside caption fits.
                                Dim plxr As Double = (Math.Cos((st) * Math.PI / 180) * (r1.Width / 2))
                                Dim plxrt As Double = (Math.Cos((st - sweep) * Math.PI / 180) * (r1.Width / 2))
                                plxrt = Math.Abs(Math.Max(plxrt, plxr) - Math.Min(plxrt, plxr))

                                Dim pla As Double = (Math.Cos((st - sweep / 2) * Math.PI / 180))
                                ' plcx and plcy point along the mid angle to 10 px beyond the rim
                                ' of the possibly shifted rd.
                                Dim plcx As Double = (pla * ((rd.Width / 2) + 10))
                                Dim plav As Double = (Math.Sin((st - sweep / 2) * Math.PI / 180))
                                Dim plcy As Double = (plav * ((rd.Height / 2) + 10))

                                If UBound(m_arrItemsLegend) >= i Then
                                    cap = m_arrItemsLegend(i)
                                Else
                                    cap = "Item " & (i + 1)
                                End If
                                ' Unlike the doughnut, the percentage uses the raw value and whole
                                ' numbers. Example: 50 out of a range sum of 150 shows "(33%)".
                                Dim per As Double = Math.Abs(o) / m_dblSeriesRangeSumY(z) * 100
                                cap += " (" & per.ToString("0") & "%)"

                                Dim vc As ValueCaption = Nothing
                                Select Case m_ValuesLocationStyle
                                    ' Inside style uses 70% of the extended radius when the slice
                                    ' is wider than plw. Otherwise it uses the full extended
                                    ' radius, with the second point at 90%.
                                    Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                                        'Default all to inside the pie caption
                                        If plxrt > plw Then
                                            vc = New ValueCaption(0, i, plcx * 0.7 + rd.Left + rd.Width / 2, plcy * 0.7 + rd.Top + rd.Height / 2, cap, sweep, (plcx * 0.7) + rd.Left + rd.Width / 2, (plcy * 0.7) + rd.Top + rd.Height / 2)
                                        Else
                                            vc = New ValueCaption(0, i, plcx + rd.Left + rd.Width / 2, plcy + rd.Top + rd.Height / 2, cap, sweep, (plcx * 0.9) + rd.Left + rd.Width / 2, (plcy * 0.9) + rd.Top + rd.Height / 2)
                                        End If
                                    ' Default style places both points at 90% and also passes the
                                    ' unit direction pla and plav.
                                    Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                                        vc = New ValueCaption(0, i, (plcx * 0.9) + rd.Left + rd.Width / 2, (plcy * 0.9) + rd.Top + rd.Height / 2, cap, sweep, (plcx * 0.9) + rd.Left + rd.Width / 2, (plcy * 0.9) + rd.Top + rd.Height / 2, pla, plav)
                                    ' Smart placement chooses a side by the sign of plcx and sets
                                    ' the caption plw beyond the pie edge at 80% of the mid-angle
                                    ' height.
                                    Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                                        If plcx > 0 Then
                                            vc = New ValueCaption(0, i, rd.Left + rd.Width + plw, plcy * 0.8 + rd.Top + rd.Height / 2, cap, sweep, (plcx * 0.8) + rd.Left + rd.Width / 2, (plcy * 0.8) + rd.Top + rd.Height / 2, 0, 1.0)
                                        Else
                                            vc = New ValueCaption(0, i, rd.Left - plw, plcy * 0.8 + rd.Top + rd.Height / 2, cap, sweep, (plcx * 0.8) + rd.Left + rd.Width / 2, (plcy * 0.8) + rd.Top + rd.Height / 2, 0, -1.0)
                                        End If
                                End Select
                                ' The caption's hot zone is the top-face pie wedge at rd, drawn
                                ' with the same negative sweep.
                                vc.AddZonePie(rd, st, -sweep)
                                m_vcc.AddCaption(vc)
                            End If
                        End If

                        ' Same rule as the doughnut chart: a slice that throws still advances st
                        ' (by 0 if its value failed conversion) and i in the Catch.
                        st -= sweep
                        i += 1
                    Catch ex As Exception
                        ' The exception is only written to debug output, and the loop goes on with
                        ' the next slice.
                        System.Diagnostics.Debug.WriteLine(ex.ToString())
                        st -= sweep
                        i += 1
                    End Try
                Next
            Next
        Next

    End Sub

End Class
