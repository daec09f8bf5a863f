' Places numeric value labels on a chart and draws them onto a CustomGraphics surface. The usual
' order is: construct with the surface and an accepted value range, feed captions through
' AddCaption, optionally SortByZ, then call Render; HighlightSelection, HitTest and GetByItemIndex
' work on the same stored captions afterwards. Captions are kept twice: in a list whose order
' drives layout and drawing, and in a dictionary keyed by series and item for direct lookup.
' Render can run an iterative collision-avoidance pass that moves labels, records the layout with
' the fewest overlaps and restores it before drawing.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

<Description("Esta clase proporciona funcionalidad para la colección de etiquetas y su renderizado según parámetros de estilo establecidos.")> Public Class ValueCaptionRenderer
    ''' <summary>
    ''' Captions in insertion order, or in z order after SortByZ; Render and HitTest walk this
    ''' order, and Render pairs position i with chart.ValuesCaptions(i).
    ''' </summary>
    Dim m_colVC As List(Of ValueCaption)
    ''' <summary>
    ''' Centers text both ways in its layout rectangle for every DrawString call in Render.
    ''' </summary>
    Dim m_sf As StringFormat

    Dim m_locStyle As STYLECAPTIONLOCATION
    ''' <summary>
    ''' Largest and smallest accepted values, used by Render to spot the captions to mark; they
    ''' start at the opposite Single extremes so the first AddCaption sets both.
    ''' </summary>
    Dim m_dblMax As Double
    Dim m_dblMin As Double

    ''' <summary>
    ''' Chooses the horizontal or vertical bar rules for inside labels and whether those labels are
    ''' rotated.
    ''' </summary>
    Dim m_blnHorizontalChart As Boolean = False

    Dim _g As CustomGraphics
    ''' <summary>
    ''' Inclusive range a caption value must fall in to be accepted by AddCaption; the defaults
    ''' allow any finite value.
    ''' </summary>
    Dim m_dblMinValue As Double = Double.MinValue
    Dim m_dblMaxValue As Double = Double.MaxValue

    ''' <summary>
    ''' Key is (seriesIndex &lt;&lt; 16) + itemIndex, as built in
    ''' GetOrAddValueCaptionBySerieAndIndex and GetByItemIndex.
    ''' </summary>
    Dim m_colVC_Dict As Dictionary(Of Int32, ValueCaption)

    ''' <summary>
    ''' Black outline drawn around filled point markers in HighlightSelection.
    ''' </summary>
    Dim m_penBlack As New Pen(Color.Black)

    Sub New(ByVal g As CustomGraphics, ByVal blnHorizontalChart As Boolean, ByVal minValue As Double, ByVal maxValue As Double)
        m_colVC = New List(Of ValueCaption)
        m_colVC_Dict = New Dictionary(Of Int32, ValueCaption)

        m_sf = New StringFormat()
        ' Sentinels: any accepted value is above Single.MinValue and below Single.MaxValue, so the
        ' first accepted caption replaces both.
        m_dblMax = System.Single.MinValue
        m_dblMin = System.Single.MaxValue
        m_blnHorizontalChart = blnHorizontalChart

        m_dblMinValue = minValue
        m_dblMaxValue = maxValue
        _g = g

        m_sf.Alignment = StringAlignment.Center
        m_sf.LineAlignment = StringAlignment.Center
    End Sub

    ''' <summary>
    ''' Ascending by z. Only the list is reordered, so after sorting, custom caption templates in
    ''' Render pair with the new list positions.
    ''' </summary>
    Public Sub SortByZ()
        m_colVC.Sort(Function(vc1, vc2) vc1.z.CompareTo(vc2.z))
    End Sub

    Public Sub AddCaption(ByVal vc As ValueCaption)
        ' Values outside the range are dropped without notice; a NaN value fails both comparisons
        ' and is dropped too.
        If (vc.ValueNumeric >= m_dblMinValue And vc.ValueNumeric <= m_dblMaxValue) Then
            m_colVC.Add(vc)

            ' A caption whose series and item key is already present replaces the dictionary
            ' entry, while the list keeps both copies.
            Me.GetOrAddValueCaptionBySerieAndIndex(vc.seriesIndex, vc.itemIndex, vc)

            If vc.ValueNumeric > m_dblMax Then
                m_dblMax = vc.ValueNumeric
            End If

            If vc.ValueNumeric < m_dblMin Then
                m_dblMin = vc.ValueNumeric
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns how far vc1 must move vertically to clear vc2, or 0 when they do not overlap; yDisp
    ''' shifts only vc1, letting m_blnSafeMove test a proposed position without moving it.
    ''' </summary>
    Private Function m_intCollide(ByRef vc1 As ValueCaption, ByRef vc2 As ValueCaption, ByVal strValueFormat As String, ByRef fnt As Font, ByRef yDisp As Integer) As Integer
        Dim d1 As Integer
        Dim d2 As Integer

        Dim h1 As Integer
        Dim h2 As Integer

        Dim intNeededDisplacement As Integer

        Dim rect1 As Rectangle
        Dim sz1 As SizeF
        Dim rect2 As RectangleF

        Dim sz2 As SizeF

        ' Text size is measured once and cached on the caption, so later calls with a different
        ' format or font reuse the first measurement.
        If vc1.Size = Nothing Then
            vc1.Size = _g.MeasureString(vc1.Caption(strValueFormat), fnt)
        End If

        sz1 = vc1.Size
        ' Width is padded by 10% so labels that would just touch are treated as overlapping.
        d1 = CInt(sz1.Width * 1.1)
        h1 = CInt(sz1.Height)
        rect1 = New Rectangle(CInt(vc1.X - d1 / 2), CInt(vc1.Y - h1 / 2 + yDisp), d1, h1)

        If vc2.Size = Nothing Then
            vc2.Size = _g.MeasureString(vc2.Caption(strValueFormat), fnt)
        End If

        sz2 = vc2.Size
        d2 = CInt(sz2.Width * 1.1)
        h2 = CInt(sz2.Height)
        rect2 = New RectangleF(CInt(vc2.X - d2 / 2), CInt(vc2.Y - h2 / 2), d2, h2)

        If rect2.IntersectsWith(rect1) Then
            ' The needed move is the larger of the two edge gaps plus 5 pixels. Example: vc1 spans
            ' y 100–120 and vc2 spans 110–130; the gaps are |120−110| = 10 and |130−100| = 30, so
            ' the result is 35.
            h1 = CInt(Math.Abs(rect1.Bottom - rect2.Top))
            d1 = CInt(Math.Abs(rect2.Bottom - rect1.Top))
            If d1 > h1 Then
                h1 = d1
            End If

            intNeededDisplacement = h1 + 5
        Else
            intNeededDisplacement = 0
        End If

        Return intNeededDisplacement
    End Function

    ''' <summary>
    ''' True when the caption at vcIndex, shifted down by yDisp (negative shifts up), overlaps no
    ''' other caption; this costs one m_intCollide call per caption.
    ''' </summary>
    Private Function m_blnSafeMove(ByRef vcIndex As Integer, ByVal strValueFormat As String, ByRef fnt As Font, ByRef yDisp As Integer) As Boolean
        Dim intShift As Integer

        For intShift = 0 To m_colVC.Count - 1
            If (intShift <> vcIndex) Then
                If (m_intCollide(m_colVC.Item(vcIndex), m_colVC.Item(intShift), strValueFormat, fnt, yDisp) <> 0) Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the live internal list, so a caller's changes affect later rendering and hit
    ''' testing.
    ''' </summary>
    Public ReadOnly Property ValueCaptions()
        Get
            Return m_colVC
        End Get
    End Property

    ''' <summary>
    ''' When vc is Nothing this only looks up the key; otherwise it stores vc under vc's own key,
    ''' ignoring the index arguments, and returns it.
    ''' </summary>
    Private Function GetOrAddValueCaptionBySerieAndIndex(ByVal seriesIndex As Int32, ByVal itemIndex As Int32, ByRef vc As ValueCaption) As ValueCaption
        Dim id As Int32
        If vc Is Nothing Then
            ' Example: series 2, item 5 gives 2 × 65536 + 5 = 131077. Keys stay distinct only
            ' while itemIndex stays within 0–65535.
            id = (seriesIndex << 16) + itemIndex
            If m_colVC_Dict.ContainsKey(id) Then
                Return m_colVC_Dict(id)
            Else
                Return Nothing
            End If
        Else
            id = (vc.seriesIndex << 16) + vc.itemIndex
            If m_colVC_Dict.ContainsKey(id) Then
                m_colVC_Dict.Remove(id)
            End If
            m_colVC_Dict.Add(id, vc)
            Return vc
        End If
    End Function

    ''' <summary>
    ''' For each selected item, looks up its caption by series and item key and outlines it;
    ''' selections with no stored caption are skipped.
    ''' </summary>
    Public Sub HighlightSelection(ByVal chart As Super2d3dGraph)
        Dim r As Rectangle
        Dim avc As ValueCaption
        Dim vc As ValueCaption

        For Each vc In chart.ItemsSelected
            If vc Is Nothing Then Continue For
            avc = GetByItemIndex(vc.seriesIndex, vc.itemIndex)
            If avc Is Nothing Then Continue For

            ' A caption with a nonzero RECT width belongs to a shape such as a bar, so its path is
            ' outlined. Otherwise a marker matching the chart's point style is redrawn at the hot
            ' spot.
            If avc.RECT.Width <> 0 Then
                _g.DrawPath(chart.HotSpotOutlineStyle, avc.PATH)
            Else
                Select Case chart.PointStyle
                    Case STYLEPOINT.STYLEPOINT_SQUARE_FILLED
                        ' Square and circle markers are grown by 1 pixel on each side (PointSize +
                        ' 2) so the highlight covers the original marker; triangles keep the plain
                        ' PointSize.
                        r = New Rectangle(CInt(avc.X_HotSpot - chart.PointSize / 2 - 1), CInt(avc.Y_HotSpot - chart.PointSize / 2 - 1), chart.PointSize + 2, chart.PointSize + 2)
                        Dim b As New SolidBrush(chart.HotSpotOutlineStyle.Color)
                        _g.FillRectangle(b, r)
                        b.Dispose()
                        _g.DrawRectangle(m_penBlack, r)

                    Case STYLEPOINT.STYLEPOINT_CIRCLE_FILLED
                        r = New Rectangle(CInt(avc.X_HotSpot - chart.PointSize / 2 - 1), CInt(avc.Y_HotSpot - chart.PointSize / 2 - 1), chart.PointSize + 2, chart.PointSize + 2)
                        Dim b2 As New SolidBrush(chart.HotSpotOutlineStyle.Color)
                        _g.FillEllipse(b2, r)
                        b2.Dispose()
                        _g.DrawEllipse(m_penBlack, r)

                    Case STYLEPOINT.STYLEPOINT_TRIANGLE_FILLED
                        ' Triangle vertices: apex half a size above the hot spot, base half a size
                        ' below.
                        Dim pts As PointF() = New PointF(2) {}
                        pts(0) = New PointF(CSng(avc.X_HotSpot), CSng(avc.Y_HotSpot - chart.PointSize / 2))
                        pts(1) = New PointF(CSng(avc.X_HotSpot + chart.PointSize / 2), CSng(avc.Y_HotSpot + chart.PointSize / 2))
                        pts(2) = New PointF(CSng(avc.X_HotSpot - chart.PointSize / 2), CSng(avc.Y_HotSpot + chart.PointSize / 2))
                        Dim b3 As New SolidBrush(chart.HotSpotOutlineStyle.Color)
                        _g.FillPolygon(b3, pts)
                        b3.Dispose()
                        _g.DrawPolygon(m_penBlack, pts)

                    Case STYLEPOINT.STYLEPOINT_CIRCLE
                        r = New Rectangle(CInt(avc.X_HotSpot - chart.PointSize / 2 - 1), CInt(avc.Y_HotSpot - chart.PointSize / 2 - 1), chart.PointSize + 2, chart.PointSize + 2)
                        Dim p As New Pen(chart.HotSpotOutlineStyle.Color)
                        _g.DrawEllipse(p, r)
                        p.Dispose()

                    Case STYLEPOINT.STYLEPOINT_TRIANGLE
                        Dim pts As PointF() = New PointF(2) {}
                        pts(0) = New PointF(CSng(avc.X_HotSpot), CSng(avc.Y_HotSpot - chart.PointSize / 2))
                        pts(1) = New PointF(CSng(avc.X_HotSpot + chart.PointSize / 2), CSng(avc.Y_HotSpot + chart.PointSize / 2))
                        pts(2) = New PointF(CSng(avc.X_HotSpot - chart.PointSize / 2), CSng(avc.Y_HotSpot + chart.PointSize / 2))
                        Dim p As New Pen(chart.HotSpotOutlineStyle.Color)
                        _g.DrawPolygon(p, pts)
                        p.Dispose()

                    Case STYLEPOINT.STYLEPOINT_SQUARE

                        r = New Rectangle(CInt(avc.X_HotSpot - chart.PointSize / 2 - 1), CInt(avc.Y_HotSpot - chart.PointSize / 2 - 1), chart.PointSize + 2, chart.PointSize + 2)
                        Dim p As New Pen(chart.HotSpotOutlineStyle.Color)
                        _g.DrawRectangle(p, r)
                        p.Dispose()

                End Select
            End If

        Next vc
    End Sub
    'end highlight selection

    Public Sub Render(ByVal blnShowDisplacementLine As Boolean, ByVal rectChart As Rectangle, ByVal itemsSelected As ArrayList, ByRef chart As Super2d3dGraph)
        Dim blnD As Boolean
        Dim intM As Integer
        Dim sngDispX As Single

        Dim fnt As Font
        Dim sz As SizeF
        Dim h As Single

        ' Lowest collision count seen across placement passes; starting at Integer.MaxValue makes
        ' the first pass always count as the best so far.
        Dim intMaxCollisions As Integer = Integer.MaxValue
        Dim bestVC As New Pen(Color.Black)
        bestVC.DashStyle = DashStyle.Dash

        ' This overwrites the chart's own setting, so a pie stays in smart placement on later
        ' renders.
        If chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE And chart.IsPie Then
            chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
        End If

        If chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT Then
            'calculate best placement:
            Dim intI As Integer
            intM = 0
            fnt = New Font(chart.ValuesFont, FontStyle.Regular)

            ' Height of one line of text in the regular value font; it is the bottom margin when
            ' labels are pulled back inside the chart area.
            sz = _g.MeasureString("0", fnt)
            h = sz.Height


            Dim bestColl As Integer
            Dim cols As Microsoft.VisualBasic.Collection

            Dim blnContinueCollisionDetection As Boolean
            ' Each pass tries to separate every overlapping pair once. The loop stops after a pass
            ' with no overlaps or after 50 passes.
            Do
                bestColl = 0
                cols = New Microsoft.VisualBasic.Collection
                blnContinueCollisionDetection = False
                intM += 1

                'save old positions
                For intI = 0 To m_colVC.Count - 1
                    ' The positions at the start of this pass are what gets stored as the best
                    ' layout if this pass counts the fewest collisions.
                    Dim v As ValueCaption = m_colVC.Item(intI)
                    v.X_Old = v.X
                    v.Y_Old = v.Y
                    v = Nothing
                Next intI

                For intI = 0 To m_colVC.Count - 1
                    Dim vc As ValueCaption = CType(m_colVC.Item(intI), ValueCaption)

                    Dim s As String = vc.Caption(chart.ValuesFormat)

                    'new: changed values caption
                    If chart.ValuesCaptions.Length > intI Then
                        ' "$$" in the template is replaced by the formatted value. A template that
                        ' yields an empty string hides the caption from both placement and
                        ' drawing.
                        s = chart.ValuesCaptions(intI).Replace("$$", s)
                    End If

                    If s <> "" Then
                        Dim intJ As Integer
                        Dim tmp As Integer

                        ' A label above the chart area is set to move down. A label too low is
                        ' lifted to PointSize + 5 pixels above the text-height margin and set to
                        ' move up.
                        If vc.Y < rectChart.Top Then
                            vc.sngYDisplacementDirection = 1
                        ElseIf vc.Y > rectChart.Bottom - h Then
                            vc.Y = rectChart.Bottom - h - chart.PointSize - 5
                            vc.sngYDisplacementDirection = -1
                        End If

                        ' Only later captions are compared, so each unordered pair is tested once
                        ' per pass.
                        For intJ = intI + 1 To m_colVC.Count - 1
                            tmp = m_intCollide(vc, m_colVC.Item(intJ), chart.ValuesFormat, fnt, 0)

                            If tmp <> 0 Then
                                bestColl += 1
                                blnContinueCollisionDetection = True

                                ' Three tries in order: move this label down by the overlap if it
                                ' is heading down and the new spot is clear; else move the other
                                ' label up if it is heading up and clear; else force this label
                                ' along its vertical direction with up to 10 pixels of random
                                ' sideways jitter.
                                If vc.sngYDisplacementDirection > 0 And m_blnSafeMove(intI, chart.ValuesFormat, fnt, tmp) Then
                                    vc.MoveTo(vc.X, vc.Y + tmp)
                                    vc.ShowDisplacementLine = True
                                    If vc.X < rectChart.Left Then
                                        vc.X = rectChart.Left
                                    ElseIf vc.X > rectChart.Right Then
                                        vc.X = rectChart.Right
                                    End If
                                    If vc.Y < rectChart.Top Then
                                        vc.sngYDisplacementDirection = 1
                                    ElseIf vc.Y > rectChart.Bottom - h Then
                                        vc.Y = rectChart.Bottom - h - chart.PointSize - 5
                                        vc.sngYDisplacementDirection = -1
                                    End If
                                ElseIf m_colVC.Item(intJ).sngYDisplacementDirection < 0 And m_blnSafeMove(intJ, chart.ValuesFormat, fnt, -tmp) Then
                                    ' Same clamping as above, applied to the other label: X is
                                    ' kept inside the chart's left and right edges, and the
                                    ' vertical direction flips at the top or bottom.
                                    m_colVC.Item(intJ).MoveTo(m_colVC.Item(intJ).X, m_colVC.Item(intJ).Y - tmp)
                                    m_colVC.Item(intJ).ShowDisplacementLine = True
                                    If m_colVC.Item(intJ).X < rectChart.Left Then
                                        m_colVC.Item(intJ).X = rectChart.Left
                                    ElseIf m_colVC.Item(intJ).X > rectChart.Right Then
                                        m_colVC.Item(intJ).X = rectChart.Right
                                    End If
                                    If m_colVC.Item(intJ).Y < rectChart.Top Then
                                        m_colVC.Item(intJ).sngYDisplacementDirection = 1
                                    ElseIf m_colVC.Item(intJ).Y > rectChart.Bottom - h Then
                                        m_colVC.Item(intJ).Y = rectChart.Bottom - h - chart.PointSize - 5
                                        m_colVC.Item(intJ).sngYDisplacementDirection = -1
                                    End If
                                Else
                                    ' With a zero horizontal direction, sngDispX keeps whatever
                                    ' value it had before.
                                    If vc.sngXDisplacementDirection > 0 Then
                                        sngDispX = Rnd() * 10
                                    ElseIf vc.sngXDisplacementDirection < 0 Then
                                        sngDispX = -Rnd() * 10
                                    End If
                                    If vc.sngYDisplacementDirection > 0 Then
                                        vc.MoveTo(vc.X + sngDispX, vc.Y + tmp)
                                    Else
                                        vc.MoveTo(vc.X + sngDispX, vc.Y - tmp)
                                    End If
                                    vc.ShowDisplacementLine = True
                                    If vc.X < rectChart.Left Then
                                        vc.X = rectChart.Left
                                    ElseIf vc.X > rectChart.Right Then
                                        vc.X = rectChart.Right
                                    End If
                                    If vc.Y < rectChart.Top Then
                                        vc.sngYDisplacementDirection = 1
                                    ElseIf vc.Y > rectChart.Bottom - h Then
                                        vc.Y = rectChart.Bottom - h - chart.PointSize - 5
                                        vc.sngYDisplacementDirection = -1
                                    End If
                                End If
                            End If
                        Next intJ
                    End If
                Next intI
                ' Fewer collisions counted in this pass means its starting positions become the
                ' best layout so far.
                If bestColl < intMaxCollisions Then
                    intMaxCollisions = bestColl
                    'save the best configuration so far:
                    For intI = 0 To m_colVC.Count - 1
                        Dim v As ValueCaption = m_colVC.Item(intI)
                        v.X_BestSoFar = v.X_Old
                        v.Y_BestSoFar = v.Y_Old
                        v = Nothing
                    Next intI
                End If
            Loop While blnContinueCollisionDetection And intM < 50
            ' The measuring font is needed only for placement; drawing creates a font for each
            ' caption.
            fnt.Dispose()

            'restore best placement:
            For intI = 0 To m_colVC.Count - 1
                ' The final layout is the best recorded one, not where the last pass left the
                ' labels.
                Dim v As ValueCaption = m_colVC.Item(intI)
                v.X = v.X_BestSoFar
                v.Y = v.Y_BestSoFar
                v = Nothing
            Next intI
        End If

        ' Drawing loop: for each caption, build a layout rectangle for the location style, pick
        ' colors, draw the optional box or shadow, then draw the text.
        For intM = 0 To m_colVC.Count - 1
            Dim vc As ValueCaption = CType(m_colVC.Item(intM), ValueCaption)

            Dim s As String = vc.Caption(chart.ValuesFormat)

            'new: changed values caption
            If chart.ValuesCaptions.Length > intM Then
                s = chart.ValuesCaptions(intM).Replace("$$", s)
            End If

            If s = "" Then Continue For

            Dim rect As RectangleF

            ' fnt is created in every branch and disposed at the end of each iteration.
            Select Case chart.ValuesLocationStyle
                Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                    ' Inside labels are italic. The measured width is the text length along the
                    ' bar, and h is its thickness.
                    fnt = New Font(chart.ValuesFont, FontStyle.Italic)
                    sz = _g.MeasureString(s, fnt)
                    sngDispX = sz.Width
                    h = sz.Height

                    If Not m_blnHorizontalChart Then
                        If vc.ValueNumeric >= 0 Then
                            ' For vertical bars the text runs vertically from 5 pixels inside the
                            ' bar's top, or the bar's bottom for negative values. If it would not
                            ' fit inside the bar, it goes just outside that end.
                            If vc.RECT.Top + 5 + sngDispX > vc.RECT.Bottom Then
                                rect = New RectangleF(CSng(vc.X - h / 2), vc.RECT.Top - 5 - sngDispX, sngDispX, h)
                            Else
                                rect = New RectangleF(CSng(vc.X - h / 2), vc.RECT.Top + 5, sngDispX, h)
                            End If
                        Else
                            If vc.RECT.Bottom - 5 - sngDispX < vc.RECT.Top Then
                                rect = New RectangleF(CSng(vc.X - h / 2), vc.RECT.Bottom + 5, sngDispX, h)
                            Else
                                rect = New RectangleF(CSng(vc.X - h / 2), vc.RECT.Bottom - 5 - sngDispX, sngDispX, h)
                            End If
                        End If
                        ' Marks that a rotation will be applied below and must be reset after
                        ' drawing.
                        blnD = True
                    Else
                        ' For horizontal bars the text sits 5 pixels inside the bar's right end,
                        ' or left end for negative values, and moves just outside when the bar is
                        ' too short.
                        If vc.ValueNumeric >= 0 Then
                            If vc.RECT.Right - 5 - sngDispX < vc.RECT.Left Then
                                rect = New RectangleF(vc.RECT.Right + 5, CSng(vc.Y - h / 2), sngDispX, h)
                            Else
                                rect = New RectangleF(vc.RECT.Right - 5 - sngDispX, CSng(vc.Y - h / 2), sngDispX, h)
                            End If
                        Else
                            If vc.RECT.Left + 5 + sngDispX > vc.RECT.Right Then
                                rect = New RectangleF(vc.RECT.Left - 5 - sngDispX, CSng(vc.Y - h / 2), sngDispX, h)
                            Else
                                rect = New RectangleF(vc.RECT.Left + 5, CSng(vc.Y - h / 2), sngDispX, h)
                            End If
                        End If
                    End If
                Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                    ' The maximum or minimum value gets bold text when the chart asks for it to be
                    ' marked. Every caption equal to that value is marked, not only the first.
                    If chart.MarkHighest And vc.ValueNumeric = m_dblMax Then
                        fnt = New Font(chart.ValuesFont, FontStyle.Bold)
                    ElseIf chart.MarkLowest And vc.ValueNumeric = m_dblMin Then
                        fnt = New Font(chart.ValuesFont, FontStyle.Bold)
                    Else
                        fnt = New Font(chart.ValuesFont, FontStyle.Regular)
                    End If
                    sz = _g.MeasureString(s, fnt)
                    sngDispX = CSng(sz.Width * 1.1)
                    h = sz.Height
                    ' Smart placement puts the label's bottom edge at Y, so it sits above its
                    ' point, centered on X.
                    rect = New RectangleF(CSng(vc.X - sngDispX / 2), CSng(vc.Y - h), sngDispX, h)

                    ' The dashed leader line from the hot spot is drawn only when the label has
                    ' moved more than 15, and either the caller asked for lines or placement moved
                    ' this label.
                    If vc.Displacement > 15 And (blnShowDisplacementLine Or vc.ShowDisplacementLine) Then
                        _g.DrawLine(bestVC, CType(vc.X_HotSpot, Single), CType(vc.Y_HotSpot, Single), CType(vc.X, Single), CType(vc.Y, Single))
                    End If
                Case Else 'STYLECAPTIONLOCATION_DEFAULT
                    If chart.MarkHighest And vc.ValueNumeric = m_dblMax Then
                        fnt = New Font(chart.ValuesFont, FontStyle.Bold)
                    ElseIf chart.MarkLowest And vc.ValueNumeric = m_dblMin Then
                        fnt = New Font(chart.ValuesFont, FontStyle.Bold)
                    Else
                        fnt = New Font(chart.ValuesFont, FontStyle.Regular)
                    End If
                    sz = _g.MeasureString(s, fnt)
                    sngDispX = CSng(sz.Width * 1.1)
                    h = sz.Height
                    ' Default placement centers the label on its point.
                    rect = New RectangleF(CSng(vc.X - sngDispX / 2), CSng(vc.Y - h / 2), sngDispX, h)

            End Select


            Dim sfBackColor As Color
            Dim sfTextColor As Color

            ' Marked highest gets a yellow back with blue text, and marked lowest gets a red back
            ' with yellow text; these fixed colors override the chart's value colors.
            If chart.MarkHighest And vc.ValueNumeric = m_dblMax Then
                sfBackColor = Color.Yellow
                sfTextColor = Color.Blue
            ElseIf chart.MarkLowest And vc.ValueNumeric = m_dblMin Then
                sfBackColor = Color.Red
                sfTextColor = Color.Yellow
            Else
                sfBackColor = Color.FromArgb(CType(chart.ValuesBackColor.A, Integer), CType(chart.ValuesBackColor.R, Integer), CType(chart.ValuesBackColor.G, Integer), CType(chart.ValuesBackColor.B, Integer))
                sfTextColor = Color.FromArgb(CType(chart.ValuesColor.A, Integer), CType(chart.ValuesColor.R, Integer), CType(chart.ValuesColor.G, Integer), CType(chart.ValuesColor.B, Integer))
            End If

            Dim rr As RoundedRectangle

            If chart.ValuesStyle = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE Then
                If Not m_blnHorizontalChart And chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                    ' For rotated inside labels, width and height are swapped so the box stands
                    ' upright along the bar, matching where the rotated text lands.
                    rr = New RoundedRectangle(_g, New RectangleF(rect.Left, rect.Top, rect.Height, rect.Width), 0.5F)
                Else
                    rr = New RoundedRectangle(_g, rect, 0.5F)
                End If
                rr.Render(sfTextColor, sfBackColor)
            End If

            If Not m_blnHorizontalChart And chart.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE Then
                ' Origin moves to the rectangle's top-left corner and turns 90° counterclockwise,
                ' so local x points up the screen and local y points right.
                _g.TranslateTransform(rect.Left, rect.Top)
                _g.RotateTransform(-90)
                If m_blnHorizontalChart Then
                    rect = New RectangleF(0, 0, rect.Width, rect.Height)
                Else
                    ' In the rotated frame, x from −Width to 0 and y from 1 to 1 + Height maps to
                    ' screen x from Left + 1 to Left + 1 + Height and y from Top to Top + Width.
                    ' That matches the upright box drawn above.
                    rect = New RectangleF(-rect.Width, 1, rect.Width, rect.Height)
                End If
            End If


            ' The shadow is the text itself, drawn 1 pixel down and right in the back color before
            ' the main text covers it.
            If chart.ValuesStyle = STYLECAPTION.STYLECAPTION_SHADOWED Then
                Dim rectShadow As RectangleF = New RectangleF(rect.Left + 1.0F, rect.Top + 1.0F, rect.Width, rect.Height)
                Using brShadow As New SolidBrush(sfBackColor)
                    _g.DrawString(s, fnt, brShadow, rectShadow, m_sf)
                End Using
            End If

            Using brText As New SolidBrush(sfTextColor)
                _g.DrawString(s, fnt, brText, rect, m_sf)
            End Using

            If blnD Then
                ' ResetTransform sets the surface back to the identity transform.
                _g.ResetTransform()
            End If
            fnt.Dispose()

        Next
        bestVC.Dispose()
    End Sub
    'end render


    Public Function HitTest(ByVal x As Integer, ByVal y As Integer, ByVal precision As Integer) As ValueCaption
        Dim intI As Integer
        Dim intJ As Integer = Integer.MaxValue
        Dim closest As ValueCaption = Nothing
        Dim tmp As Integer
        ' Distances are compared squared, so no square root is needed; a precision of 0 can match
        ' only captions with a shape.
        Dim precision2 As Integer = precision * precision


        For intI = 0 To m_colVC.Count - 1
            With CType(m_colVC.Item(intI), ValueCaption)
                ' Captions with a shape are hit by containment, and the first one found in list
                ' order wins.
                If .HasShape Then
                    If .Contains(x, y) Then
                        Return m_colVC.Item(intI)
                    End If
                Else
                    ' Point-style captions are hit when their hot spot lies closer than
                    ' |precision|.
                    tmp = (.X_HotSpot - x) * (.X_HotSpot - x) + (.Y_HotSpot - y) * (.Y_HotSpot - y)
                    If tmp < precision2 Then
                        ' A negative precision searches for the closest hot spot within range.
                        ' Example: precision −5 gives a limit of 25; hot spots at squared
                        ' distances 16 and 9 return the one at 9. A positive precision returns the
                        ' first hot spot in range.
                        If precision < 0 Then
                            If tmp < intJ Then
                                intJ = tmp
                                closest = m_colVC.Item(intI)
                            End If
                        Else
                            Return m_colVC.Item(intI)
                        End If
                    End If
                End If


            End With
        Next intI

        ' With a positive precision, reaching here means nothing was hit.
        If precision < 0 Then
            Return closest
        Else
            Return Nothing
        End If
    End Function
    'end hit test


    Public Function GetByItemIndex(ByVal seriesIndex As Int32, ByVal itemIndex As Int32) As ValueCaption
        ' Same key formula as the dictionary, so this returns the caption most recently added for
        ' that series and item, or Nothing.
        Dim uid As Int32 = (seriesIndex << 16) + itemIndex
        If m_colVC_Dict.ContainsKey(uid) Then
            Return m_colVC_Dict(uid)
        Else
            Return Nothing

        End If
    End Function

End Class
