' Draws the tornado chart and handles click selection of its values. m_DrawTornadoGraph paints
' background bands, grid lines and axis labels, then a shadow pass and a gradient bar pass for up
' to three series. For each bar it registers a ValueCaption with a hit zone in m_vcc.
' Super2d3dGraph_MouseUp hit-tests those captions across m_Charts, raises ValueClick and updates
' m_ItemsSelected. The public selection methods add, remove, move, grow or clear entries of
' m_ItemsSelected, keep highlight colours and highlight bounds in step when auto highlight is on,
' and call SelectionRefresh when m_blnAutoRefresh is set.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable


    '********************************************************************************************************
    '********************************************************************************************************
    Private Sub m_DrawTornadoGraph(ByVal r As Rectangle)
        ' Draws into _g within r. Items stack top to bottom, one row each, and bars grow left and
        ' right from a shared centre line x2.
        Dim cbarra1 As Color
        Dim cbarra2 As Color
        Dim cbarra1a As Color
        Dim cbarra2a As Color

        Dim dblValor As Double
        Dim oEnumerator As IEnumerator
        Dim i As Long
        Dim j As Long
        Dim x2 As Long
        Dim dblVal As Double
        Dim h1 As Long
        Dim penTicks As Pen
        Dim y2 As Double
        Dim rectangulo As Rectangle
        Dim rf As RectangleF
        Dim sf As New StringFormat

        ' With no items the row height below would divide by zero, so nothing is drawn.
        If m_lngNumX = 0 Then Exit Sub

        Dim h As Double

        ' Only series 0 to 2 are drawn, or fewer when m_arrSeries has fewer entries.
        h1 = Math.Min(UBound(m_arrSeries), 2)

        h = r.Height / m_lngNumX
        ' h is the height of one item row, and dblValor is the bar thickness derived from it. x2,
        ' computed next, maps m_dblSeriesMiddleY across the width: with middle 0 and range 200, (0
        ' + 100) / 200 places the centre at half of r.Width.
        dblValor = m_sngCalcThickness(h)

        'The X position of the middle point...
        x2 = r.Left + (m_dblSeriesMiddleY + m_dblSeriesRangeY / 2) / m_dblSeriesRangeY * r.Width

        'Y Axis...

        If m_blnYAxisLabelsRotated Then
            ' Rotated labels are right-aligned so the text ends at its anchor point.
            sf.Alignment = StringAlignment.Far
        Else
            sf.Alignment = StringAlignment.Center
        End If

        penTicks = New Pen(m_YAxisColor)
        penTicks.DashStyle = DashStyle.Dot

        Dim dblValorX As Double
        Dim s2 As SizeF
        Dim wds As Integer
        Dim whs As Integer
        Dim ladoS As Integer
        Dim ladoP As Double


        ' y2 holds an X position. N dividers give N + 1 vertical lines and N background bands; the
        ' j < N check below skips a band after the last line.
        If m_lngNumDividersY > 0 Then
            For j = 0 To m_lngNumDividersY
                'X Position for the divider...
                y2 = r.Left + j * r.Width / m_lngNumDividersY


                'Background color...
                If (m_WallsBackStyle <> STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT) And (j < m_lngNumDividersY) Then
                    If j Mod 2 = 0 Then
                        cbarra1 = m_WallsBackColorPrincipal
                    Else
                        cbarra1 = m_WallsBackColorSecondary
                    End If

                    If (m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS) Then 'Simple band mode, use single color
                        Using br As New SolidBrush(cbarra1)
                            _g.FillRectangle(br, Rectangle.FromLTRB(y2, r.Top, r.Left + (j + 1) * r.Width / m_lngNumDividersY, r.Bottom))
                        End Using
                    Else 'Each band is on each band, use cross color effect
                        ' In this mode each band is split into per-row cells in a checkerboard.
                        ' The cell colour starts from the column parity and flips after every row,
                        ' so column 0 runs principal, secondary, and so on, while column 1 runs
                        ' secondary, principal. Cells are shifted up by an eighth of a row.
                        For i = 0 To (m_lngNumX - 1)

                            dblVal = r.Top + i * h - h * 0.125
                            Using br As New SolidBrush(cbarra1)
                                _g.FillRectangle(br, Rectangle.FromLTRB(y2, dblVal, r.Left + (j + 1) * r.Width / m_lngNumDividersY, r.Top + (i + 1) * h - h * 0.125))
                            End Using
                            If (i + j) Mod 2 = 0 Then
                                cbarra1 = m_WallsBackColorSecondary
                            Else
                                cbarra1 = m_WallsBackColorPrincipal
                            End If
                        Next
                    End If
                End If

                'The line...
                _g.DrawLine(m_GridLineStyle, y2, r.Top, y2, r.Bottom)

                'Ticks...
                _g.DrawLine(penTicks, y2, r.Bottom, y2, r.Bottom + m_YAxisTickLength)

                'Caption...
                dblValorX = Math.Abs(j * m_dblSeriesMaxY * 2 / m_lngNumDividersY - m_dblSeriesMaxY)

                ' The label value mirrors around the centre: |j * 2 * max / N - max| with max 100
                ' and N 4 gives 100, 50, 0, 50, 100. Both sides therefore show magnitudes.
                If m_blnYAxisLabelsRotated Then

                    s2 = _g.MeasureString(dblValorX.ToString(m_YAxisNumericFormat), m_YAxisValuesFont)

                    ' The label is offset by its width divided by the square root of 2 so the -45
                    ' degree text ends near its tick. The translation comes first and the rotation
                    ' second, so the text turns about its own corner and is then drawn at 0,0.
                    rf = New RectangleF(y2 - s2.Width / 1.4142, r.Bottom + 10 + s2.Width / 1.4142, s2.Width, s2.Height)

                    _g.TranslateTransform(rf.Left, rf.Top)
                    _g.RotateTransform(-45)
                    rf = New RectangleF(0, 0, rf.Width, rf.Height)
                Else
                    rf = New RectangleF(y2 - (r.Width / m_lngNumDividersY) / 2, r.Bottom + 10, (r.Width / m_lngNumDividersY), 20)
                End If
                Using br As New SolidBrush(m_YAxisColor)
                    _g.DrawString(dblValorX.ToString(m_YAxisNumericFormat), m_YAxisValuesFont, br, rf, sf)
                End Using

                ' The reset after each label stops a rotation from carrying into the next label or
                ' into later drawing.
                _g.ResetTransform() 'To avoid problems if RotateTransform... 
            Next
        End If

        penTicks.Dispose()

        'X Axis...
        sf.Alignment = StringAlignment.Center

        If m_blnShowDividersX Then
            ' Separators are drawn only between rows, not at the top or bottom edge.
            For i = 1 To (m_lngNumX - 1)

                dblVal = r.Top + i * h

                _g.DrawLine(m_GridLineStyle, r.Left, dblVal, r.Right, dblVal)
            Next
        End If

        'X Axis items labels...
        If m_blnXAxis Then
            ' NoClip lets labels run past their layout rectangle.
            sf.FormatFlags = StringFormatFlags.NoClip

            ' The loop bound takes the smaller of the legend size and the item count. Extra legend
            ' entries are skipped, and a short legend is never indexed past its end. This branch
            ' draws unrotated text, right-aligned in a box ending 10 px left of the plot and
            ' centred on the row.
            If m_blnXAxisLabelsRotated90 Then
                sf.Alignment = StringAlignment.Far

                For i = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    s2 = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont)
                    ladoS = s2.Width + 10
                    s2 = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont)
                    ladoP = s2.Height

                    rf = New RectangleF(r.Left - ladoS - 10, r.Top + i * h + h / 2 - ladoP / 2, ladoS, ladoP)

                    Using br As New SolidBrush(m_XAxisColor)
                        _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, br, rf, sf)
                    End Using
                Next

            ElseIf m_blnXAxisLabelsRotated Then
                sf.Alignment = StringAlignment.Far

                For i = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    s2 = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont)
                    wds = s2.Width + 10
                    ' The label box width is capped at m_intXAxisHeight.
                    wds = Math.Min(m_intXAxisHeight, wds)
                    s2 = _g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont)
                    whs = s2.Height

                    rf = New RectangleF(r.Left - wds / 1.4142, r.Top + i * h + h / 2 - wds / 1.4142, wds, whs)


                    ' The rotation is set first and the translation is appended, so the text turns
                    ' 45 degrees about its own corner and is then moved into place.
                    _g.RotateTransform(45)
                    _g.TranslateTransform(rf.Left, rf.Top, MatrixOrder.Append)
                    rf = New RectangleF(0, 0, rf.Width, rf.Height)

                    Using br As New SolidBrush(m_XAxisColor)
                        _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, br, rf, sf)
                    End Using
                    _g.ResetTransform()
                Next
            Else
                sf.Alignment = StringAlignment.Center

                For i = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    ' In the default mode the text is turned 90 degrees. Its box is one row height
                    ' wide and 250 long and starts 10 px left of the plot.
                    rf = New RectangleF(r.Left - 10, r.Top + i * h - h * 0.125, h, 250)
                    _g.RotateTransform(90)
                    _g.TranslateTransform(rf.Left, rf.Top, MatrixOrder.Append)
                    rf = New RectangleF(0, 0, rf.Width, rf.Height)
                    Using br As New SolidBrush(m_XAxisColor)
                        _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, br, rf, sf)
                    End Using
                    _g.ResetTransform()
                Next
            End If

        End If

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap


        Dim idx As Integer

        '*** First the shadows
        If m_blnShadow Then
            ' The shadow pass runs before the bar pass so bars paint over their shadows. Each
            ' series restarts at row 0, and dblVal is the top of a bar centred in its row.
            For j = 0 To h1
                dblVal = r.Top + h * 0.5 - dblValor / 2 'Y position : _x
                idx = 0
                oEnumerator = m_arrSeries(j).GetEnumerator()
                While oEnumerator.MoveNext()
                    Try
                        ' A Nothing entry draws nothing but still advances idx and dblVal, so
                        ' later items keep their rows. The Catch advances them the same way when a
                        ' value fails to convert.
                        If oEnumerator.Current IsNot Nothing Then

                            ' Only the magnitude is used and the series decides the side. Series 0
                            ' is negated so it grows left, while series 1 and 2 both grow right
                            ' from the same row position.
                            ladoP = Math.Abs(CType(oEnumerator.Current, Double))

                            'Calculate the color ramp...
                            If j = 0 Then ladoP = -ladoP
                            ' This call gets the item's colours; the shadow uses the
                            ' semi-transparent pair with alpha 128.
                            m_CalculateColorRampFromItem(j, idx, cbarra1, cbarra2, cbarra1a, cbarra2a, True)

                            'This is the final value...
                            ladoS = ladoP / m_dblSeriesMaxY * (r.Width / 2)

                            ' ladoS scales a value to half the plot width. A value of 50 with max
                            ' 100 on a 400 px plot gives 100 px. For series 0 this is -100, so the
                            ' rectangle starts 100 px left of x2 and is 100 px wide.
                            If ladoS < 0 Then 'push to the left...
                                rectangulo = New Rectangle(x2 + ladoS, dblVal, -ladoS, dblValor)
                                m_DrawRectShadow(rectangulo, cbarra1a, cbarra2a)
                            Else
                                ' A zero-length bar becomes 1 px wide so the bar and its hit zone
                                ' still exist.
                                If ladoS = 0 Then ladoS = 1

                                rectangulo = New Rectangle(x2, dblVal, ladoS, dblValor)
                                ' The shade colours are passed in the reverse order from the
                                ' left-side call, mirroring the shadow gradient.
                                m_DrawRectShadow(rectangulo, cbarra2a, cbarra1a)

                            End If
                        End If
                        idx += 1
                        dblVal += h
                    Catch ex As Exception
                        idx += 1
                        dblVal += h
                    End Try
                End While
            Next
        End If

        '*** Draw the tornado items
        Dim vc As ValueCaption
        ' The bar pass repeats the shadow pass geometry so each bar lands on its shadow.
        For j = 0 To h1
            dblVal = r.Top + h * 0.5 - dblValor / 2 'Y position : _x
            idx = 0
            oEnumerator = m_arrSeries(j).GetEnumerator()

            While oEnumerator.MoveNext()
                Try
                    If oEnumerator.Current IsNot Nothing Then
                        ladoP = Math.Abs(CType(oEnumerator.Current, Double))

                        'Calculate the color ramp...
                        If j = 0 Then ladoP = -ladoP
                        m_CalculateColorRampFromItem(j, idx, cbarra1, cbarra2, cbarra1a, cbarra2a, True)


                        'This is the final value...
                        ladoS = ladoP / m_dblSeriesMaxY * (r.Width / 2)

                        If ladoS < 0 Then 'push to the left...
                            rectangulo = New Rectangle(x2 + ladoS, dblVal, -ladoS, dblValor)
                            ' The bar is filled with a horizontal gradient from the darker to the
                            ' lighter shade.
                            Using lgb As New LinearGradientBrush(rectangulo, cbarra1, cbarra2, LinearGradientMode.Horizontal)
                                _g.FillRectangle(lgb, rectangulo)
                            End Using
                        Else
                            If ladoS = 0 Then ladoS = 1

                            rectangulo = New Rectangle(x2, dblVal, ladoS, dblValor)
                            Using lgb As New LinearGradientBrush(rectangulo, cbarra1, cbarra2, LinearGradientMode.Horizontal)
                                _g.FillRectangle(lgb, rectangulo)
                            End Using
                        End If

                        ' Each bar is outlined with its own series' pen.
                        _g.DrawRectangle(m_arrSeriesBorderStyle(j), rectangulo)

                        'Caption... 
                        If (m_blnShowValues = True Or m_blnHotSpots) Then
                            If ladoS < 0 Then
                                ' For a left bar the label sits 10 px outside its left end, and
                                ' the anchor X, Left - ladoS, works out to x2. For a right bar the
                                ' label sits 25 px past the outer end, and the anchor is that end.
                                vc = New ValueCaption(j, idx, rectangulo.Left - 10, rectangulo.Top + rectangulo.Height / 2, CType(oEnumerator.Current, String), rectangulo.Left - ladoS, rectangulo.Top + rectangulo.Height / 2)
                            Else
                                vc = New ValueCaption(j, idx, rectangulo.Right + 25, rectangulo.Top + rectangulo.Height / 2, CType(oEnumerator.Current, String), rectangulo.Right, rectangulo.Top + rectangulo.Height / 2)
                            End If

                            ' The bar rectangle is the zone that hit testing checks against.
                            vc.AddZoneRectangle(rectangulo)

                            m_vcc.AddCaption(vc)
                        End If
                    End If

                    idx += 1
                    dblVal += h
                Catch ex As Exception
                    idx += 1
                    dblVal += h
                End Try
            End While
        Next
        ' penTicks was already disposed after the divider loop; only sf remains here.
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' The base colour depends on chart type. Pie and Gantt charts colour by item index when
    ''' m_arrSeriesColor has that many entries; all other charts colour by series index. A per-item
    ''' entry in m_ItemsColor overrides either choice. Only c1, c2, c1a and c2a are assigned,
    ''' although every parameter is ByRef.
    ''' </summary>
    Protected Sub m_CalculateColorRampFromItem(ByRef serieIndex As Integer, ByRef itemIndex As Integer, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, ByRef blnSombraTransparente As Boolean, Optional ByRef percentage As Double = 0.2)
        Dim cbarra1a As Color
        Dim cbarra2a As Color

        'Calculate the color ramp...
        Dim c As Color

        If (m_blnIsPie() Or m_lngStyle = STYLE2D3D.STYLE2D_GANTT) And m_arrSeriesColor.Length > itemIndex Then
            c = m_arrSeriesColor(itemIndex)
        Else
            c = m_arrSeriesColor(serieIndex)
        End If

        If IsArray(Me.m_ItemsColor) Then
            If m_ItemsColor.Length() > serieIndex AndAlso m_ItemsColor(serieIndex) IsNot Nothing Then
                If m_ItemsColor(serieIndex).Count > itemIndex Then

                    c = m_ItemsColor(serieIndex)(itemIndex)
                End If
            End If
        End If

        ' Solid colour mode or a percentage of 0 gives a flat bar. Otherwise c1 is darkened and c2
        ' lightened by the percentage, which defaults to 0.2.
        If m_blnSolidColor = True Or percentage = 0 Then
            c1 = c
            c2 = c1
        Else
            c1 = ControlPaint.Dark(c, percentage)
            c2 = ControlPaint.Light(c, percentage)
        End If

        ' The shadow shades darken c1 and c2 once more. Their alpha is 128 for transparent shadows
        ' and 255 otherwise.
        cbarra1a = ControlPaint.Dark(c1, percentage)
        cbarra2a = ControlPaint.Dark(c2, percentage)

        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, cbarra1a.R, cbarra1a.G, cbarra1a.B)
            c2a = Color.FromArgb(128, cbarra2a.R, cbarra2a.G, cbarra2a.B)
        Else
            c1a = Color.FromArgb(255, cbarra1a.R, cbarra1a.G, cbarra1a.B)
            c2a = Color.FromArgb(255, cbarra2a.R, cbarra2a.G, cbarra2a.B)
        End If
    End Sub

    ''' <summary>
    ''' Builds the same ramp from an explicit colour, with a fixed 0.2 and no shortcut for a zero
    ''' percentage.
    ''' </summary>
    Protected Sub m_CalculateColorRampFromColor(ByVal color As Color, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, ByVal blnSombraTransparente As Boolean)
        Dim cbarra1a As Color
        Dim cbarra2a As Color

        If m_blnSolidColor = True Then
            c1 = color
            c2 = c1
        Else
            c1 = ControlPaint.Dark(color, 0.2)
            c2 = ControlPaint.Light(color, 0.2)
        End If


        cbarra1a = ControlPaint.Dark(c1, 0.2)
        cbarra2a = ControlPaint.Dark(c2, 0.2)


        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, cbarra1a.R, cbarra1a.G, cbarra1a.B)
            c2a = Color.FromArgb(128, cbarra2a.R, cbarra2a.G, cbarra2a.B)
        Else
            c1a = Color.FromArgb(255, cbarra1a.R, cbarra1a.G, cbarra1a.B)
            c2a = Color.FromArgb(255, cbarra2a.R, cbarra2a.G, cbarra2a.B)
        End If
    End Sub

    Private Sub Super2d3dGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The license check runs when the control loads.
        CheckLicense()
    End Sub


#Region "MouseUp, MouseDrop, MouseEnter, MouseLeave, MouseMove"

    Private Sub Super2d3dGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Ends a selection drag. Then, on a left click with hot spots enabled, it selects the
        ' value under the cursor. blnRefrescar records whether anything changed so
        ' SelectionRefresh runs once, in Finally, even after an exception.
        Dim blnRefrescar As Boolean


        Try
            ' SelectionDragEnd is raised before the m_blnHasDragged exit, so it fires even when
            ' this release ends a mouse drag.
            If m_blnItemsSelectedDragged Then
                m_blnItemsSelectedDragged = False
                RaiseEvent SelectionDragEnd(_g)
            End If

            ' A release that ends a mouse drag is not handled as a click.
            If m_blnHasDragged Then Exit Sub

            m_MouseLastX = e.X
            m_MouseLastY = e.Y

            If m_blnHotSpots Then

                If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

                ' Without Ctrl or Shift a click replaces the selection; with either key it adds to
                ' the selection.
                If (Control.ModifierKeys And Keys.Control) = 0 And (Control.ModifierKeys And Keys.Shift) = 0 Then
                    If m_blnSelectionClearOnMouseClick Then If m_SelectionClear() Then blnRefrescar = True
                End If

                'SOLO si no hay mas caption...
                Dim vc As ValueCaption = Nothing
                ' Each chart in m_Charts is hit-tested against its own captions, and the first hit
                ' wins. ValueClick is raised before the selection changes. If adding the caption
                ' returns False, the loop ends without marking a refresh for this hit.
                For Each g As Super2d3dGraph In m_Charts
                    Dim vcc As ValueCaptionRenderer = g.m_vcc
                    If vcc IsNot Nothing Then
                        vc = vcc.HitTest(e.X, e.Y, m_HotSpotHitTestPrecision)
                        If vc IsNot Nothing Then
                            RaiseEvent ValueClick(_g, vc.seriesIndex, vc.itemIndex)
                            If Me.m_SelectionAddValueCaption(vc, False) = False Then Exit For
                            blnRefrescar = True
                            Exit For
                        End If
                    End If
                Next

                ' A click on an empty area clears the selection under the same modifier rule and
                ' then refreshes in any case.
                If vc Is Nothing Then
                    If (Control.ModifierKeys And Keys.Control) = 0 And (Control.ModifierKeys And Keys.Shift) = 0 Then If m_blnSelectionClearOnMouseClick Then If m_SelectionClear() Then blnRefrescar = True
                    blnRefrescar = True
                End If
            End If
        Catch ex As Exception

        Finally
            If blnRefrescar Then SelectionRefresh()
        End Try
    End Sub
#End Region

#Region "Selection operations"
    ''' <summary>
    ''' An item can be added only when m_vcc holds a caption for that pair, which a prior draw
    ''' creates. Otherwise nothing is added.
    ''' </summary>
    Public Sub SelectionAddItem(ByVal seriesIndex As Integer, ByVal itemIndex As Integer)
        m_SelectionAddItem(seriesIndex, itemIndex)
        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    ''' <summary>
    ''' Without caps the limits are plus and minus Double.MaxValue, so values are effectively
    ''' unbounded.
    ''' </summary>
    Public Sub SelectionOpAdd(ByVal dx As Double, ByVal dy As Double)
        m_ItemsSelected_Add(dx, dy, -Double.MaxValue, Double.MaxValue, -Double.MaxValue, Double.MaxValue)
    End Sub

    Public Sub SelectionOpAdd(ByVal dx As Double, ByVal dy As Double, ByVal xMinCap As Double, ByVal xMaxCap As Double, ByVal yMinCap As Double, ByVal yMaxCap As Double)
        m_ItemsSelected_Add(dx, dy, xMinCap, xMaxCap, yMinCap, yMaxCap)
    End Sub

    Public Sub SelectionOpMultiply(ByVal dx As Double, ByVal dy As Double)
        m_ItemsSelected_MultiplyBy(dx, dy, -Double.MaxValue, Double.MaxValue, -Double.MaxValue, Double.MaxValue)
    End Sub

    Public Sub SelectionOpMultiply(ByVal dx As Double, ByVal dy As Double, ByVal xMinCap As Double, ByVal xMaxCap As Double, ByVal yMinCap As Double, ByVal yMaxCap As Double)
        m_ItemsSelected_MultiplyBy(dx, dy, xMinCap, xMaxCap, yMinCap, yMaxCap)
    End Sub

    ''' <summary>
    ''' Looks up the drawn caption and adds it with True, whereas the mouse click path passes False.
    ''' </summary>
    Private Sub m_SelectionAddItem(ByVal seriesIndex As Integer, ByVal itemIndex As Integer)
        Dim vc As ValueCaption = Nothing
        If m_vcc IsNot Nothing Then
            vc = m_vcc.GetByItemIndex(seriesIndex, itemIndex)
            If vc IsNot Nothing Then m_SelectionAddValueCaption(vc, True)
        End If

    End Sub

    Public Sub SelectionRemoveItem(ByVal seriesIndex As Integer, ByVal itemIndex As Integer)
        ' If no chart has been drawn yet, the graph is refreshed first so captions exist to match
        ' against.
        If m_vcc Is Nothing Then m_RefreshGraph(True)
        If m_vcc IsNot Nothing Then
            For Each vc As ValueCaption In m_ItemsSelected
                If vc Is Nothing Then Continue For
                ' Only the first match is removed. The loop exits right after Remove, because
                ' continuing a For Each over a modified ArrayList would throw. The highlight
                ' colour is also dropped when auto highlight is on.
                If vc.seriesIndex = seriesIndex And vc.itemIndex = itemIndex Then
                    m_ItemsSelected.Remove(vc)
                    If m_SelectionAutoHighlight = False Then
                        Exit For
                    Else
                        ItemColorRemove(vc.seriesIndex, vc.itemIndex)
                        Exit For
                    End If
                End If
            Next
        End If

        ' The refresh runs even when no entry matched.
        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Property EnableRectangularSelectionOnDrag() As Boolean
        Get
            Return m_EnableRectangularSelectionOnDrag
        End Get
        Set(ByVal value As Boolean)
            m_EnableRectangularSelectionOnDrag = value
        End Set
    End Property

    <Description("Specifies the key used for adjusting/moving chart items values while dragging with the mouse.")> _
   Public Property EnableDragItemsWithControlKey() As Boolean
        Get
            Return m_EnableDragItemsWithControl
        End Get
        Set(ByVal value As Boolean)
            m_EnableDragItemsWithControl = value
        End Set
    End Property

    <Description("Returns an ArrayList of ValueCaption objects corresponding to the entire selection")> _
    Public ReadOnly Property SelectionItems() As ArrayList
        Get
            ' Returns the live list rather than a copy, so a caller's changes to it change the
            ' selection.
            Return m_ItemsSelected
        End Get
    End Property

    <Description("Returns the ValueCaption object corresponding to the active cursor")> _
    Public ReadOnly Property ActiveItem() As ValueCaption
        Get
            Return m_caption
        End Get
    End Property

    ''' <summary>
    ''' Returns True when something was cleared, either the active caption or a non-empty list, so
    ''' callers refresh only then. A Nothing list is replaced by an empty one so later loops can use
    ''' it.
    ''' </summary>
    Private Function m_SelectionClear() As Boolean
        Dim blnEstado As Boolean = False

        If m_caption IsNot Nothing Then
            blnEstado = True
            m_caption = Nothing
        End If

        If m_ItemsSelected Is Nothing Then
            m_ItemsSelected = New ArrayList
        Else
            If m_ItemsSelected.Count > 0 Then
                If Me.m_SelectionAutoHighlight Then
                    Dim h As Integer
                    For h = 0 To m_ItemsSelected.Count - 1
                        Dim vc As ValueCaption = m_ItemsSelected(h)
                        If vc IsNot Nothing Then Me.ItemColorRemove(vc.seriesIndex, vc.itemIndex)
                    Next
                End If

                m_ItemsSelected.Clear()
                blnEstado = True
            End If
        End If

        ' The data source's selection is cleared too, with m_blnDataSourceUpdating set during the
        ' call. Errors from that call are ignored, and the flag is always reset.
        If m_DataSource IsNot Nothing Then
            Try
                m_blnDataSourceUpdating = True
                m_DataSource.ClearSelection()
            Catch ex As Exception
            Finally
                m_blnDataSourceUpdating = False
            End Try
        End If

        m_SelectionAutoHighlightBoundClear()

        Return blnEstado
    End Function

    Private Sub m_SelectionAutoHighlightBoundClear()
        'reset
        m_SelectionAutoHighlightMaxSerie = 0
        ' The minimums start at Integer.MaxValue and the maximums at 0 so the first BoundCheck
        ' sets both. For example, checking series 2, item 5 after a reset gives min and max series
        ' 2 and min and max item 5.
        m_SelectionAutoHighlightMaxItem = 0
        m_SelectionAutoHighlightMinSerie = Integer.MaxValue
        m_SelectionAutoHighlightMinItem = Integer.MaxValue
    End Sub

    Private Sub m_SelectionAutoHighlightBoundCheck(ByVal seriesIndex As Integer, ByVal itemIndex As Integer)
        ' Widens the tracked bounds so they include this series and item pair.
        If seriesIndex > m_SelectionAutoHighlightMaxSerie Then m_SelectionAutoHighlightMaxSerie = seriesIndex
        If seriesIndex < m_SelectionAutoHighlightMinSerie Then m_SelectionAutoHighlightMinSerie = seriesIndex
        If itemIndex > m_SelectionAutoHighlightMaxItem Then m_SelectionAutoHighlightMaxItem = itemIndex
        If itemIndex < m_SelectionAutoHighlightMinItem Then m_SelectionAutoHighlightMinItem = itemIndex
    End Sub

    Public Sub SelectionClear()
        ' And evaluates both sides, so m_SelectionClear always runs. The refresh happens only when
        ' something changed and auto refresh is on.
        If m_SelectionClear() And m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Sub SelectionMoveLeft(ByVal offset As Integer, ByVal wrap As Boolean)
        ' Left and right shift the item index. Up and down shift the series index, with up
        ' positive.
        m_SelectionOffset(0 - offset, 0, wrap)
        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Sub SelectionMoveRight(ByVal offset As Integer, ByVal wrap As Boolean)
        m_SelectionOffset(offset, 0, wrap)
        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Sub SelectionMoveUp(ByVal offset As Integer, ByVal wrap As Boolean)
        m_SelectionOffset(0, offset, wrap)
        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Sub SelectionMoveDown(ByVal offset As Integer, ByVal wrap As Boolean)
        m_SelectionOffset(0, 0 - offset, wrap)
        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Sub SelectionGrow(ByVal amount As Integer)
        If m_vcc Is Nothing Then m_RefreshGraph(True)


        Dim c As New ArrayList

        ' The half-width is amount + 1 halved on each side. Amount 1 becomes 2, giving a range of
        ' plus or minus 1, so each selected cell grows to a 3 by 3 block of series and items.
        ' Amount 3 gives a 5 by 5 block.
        amount += 1 'SINCE WE'LL BE ADJUSTING AROUND dx=amount / 2;

        Dim offsetX As Integer
        Dim offsetY As Integer

        'reset
        m_SelectionAutoHighlightBoundClear()

        ' The highlight bounds were reset above and are rebuilt only from cells in the grown set.
        Dim vc As ValueCaption
        For Each vc In m_ItemsSelected
            If vc Is Nothing Then Continue For
            offsetY = vc.seriesIndex
            offsetX = vc.itemIndex

            For i As Integer = offsetY - amount / 2 To offsetY + amount / 2
                For j As Integer = offsetX - amount / 2 To offsetX + amount / 2
                    ' The series index is limited by m_arrSeries.Length, and the item index by the
                    ' item count of series 0.
                    If (i >= 0 And i < m_arrSeries.Length _
                      And j >= 0 And j < CType(m_arrSeries(0), ArrayList).Count) Then

                        Dim vc2 As ValueCaption = m_vcc.GetByItemIndex(i, j)

                        ' Overlapping neighbourhoods add each caption once. A pair with no caption
                        ' adds a single Nothing entry, which the other loops skip. Highlight
                        ' colours are set only for newly added cells; earlier highlights stay as
                        ' they are.
                        If c.Contains(vc2) = False Then
                            c.Add(vc2)
                            If m_SelectionAutoHighlight Then
                                Me.ItemColorSet(i, j, m_SelectionAutoHighlightColor)
                                If m_SelectionAutoHighlightBounded Then m_SelectionAutoHighlightBoundCheck(i, j)
                            End If
                        End If
                    End If
                Next
            Next
        Next

        ' The active caption is dropped and the grown list replaces the selection wholesale.
        m_caption = Nothing

        m_ItemsSelected = c

        If m_blnAutoRefresh Then SelectionRefresh()
    End Sub

    Public Function SelectionContains(ByVal serieIndex As Integer, ByVal itemIndex As Integer) As Boolean
        ' A Nothing list means nothing is selected; otherwise the list is scanned linearly for the
        ' pair.
        If m_ItemsSelected Is Nothing Then Return False

        For Each vc As ValueCaption In m_ItemsSelected
            If vc Is Nothing Then Continue For
            If vc.seriesIndex = serieIndex And vc.itemIndex = itemIndex Then Return True
        Next

        Return False
    End Function

#End Region

#Region "Events"

    ' Tell any listeners that a new value was selected
#End Region


End Class
