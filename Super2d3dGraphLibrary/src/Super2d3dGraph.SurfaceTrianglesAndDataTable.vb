' Draws two parts of the chart: a 3D surface built from triangles, and a data table of values, in
' a general form and a Gantt form. The surface routine reads the points of series 0 three at a
' time as triangles. It drops the triangles that face away, sorts the rest by depth, paints them
' back to front and queues their value captions in m_vcc. The data table routines compute a
' centred layout from the control's rectangle and draw straight onto the shared _g graphics. The
' general table also stores the visible index range in the *_CurrentValue fields for other code to
' read.
Imports System.Drawing.Drawing2D

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl



    ' CACHE

    Private Function GetXYZFormattedValueCaption(ByVal vcIndex As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double) As String
        ' Each index is formatted only once, the first time it is seen. Later calls with the same
        ' vcIndex return the cached "x:y:z" text even if x, y or z have changed since.
        If (Not m_valuesFormattedDict.ContainsKey(vcIndex)) Then
            m_valuesFormattedDict.Add(vcIndex, x.ToString(m_strValuesFormat) & ":" & y.ToString(m_strValuesFormat) & ":" & z.ToString(m_strValuesFormat))
        End If
        Return m_valuesFormattedDict(vcIndex)
    End Function

    ''' <summary>
    ''' Paints triangles with the painter's method: project, cull, sort by depth, then fill and
    ''' outline from farthest to nearest. The grid is drawn before the triangles and the box after
    ''' them, so the box stays on top.
    ''' </summary>
    Private Sub m_DrawXYZSurfaceTriangle(ByVal r As Rectangle)
        ' With no X points there is no surface, and the grid is not drawn either.
        If m_lngNumX = 0 Then Exit Sub
        Me.m_DrawGridXYZ_Start(r, False, False)
        Me.m_DrawGridXYZ_Start(r, False, True)

        Dim cs As Color
        Dim ce As Color
        Dim h1, h2 As HsbColorUtil
        Dim s As Integer
        Dim x, xa As Double
        Dim y, ya, yb As Double
        Dim x2, y2, z2 As Double
        Dim vt As Double
        Dim i As Integer
        Dim c As Color
        Dim p0, p1, p2 As New PointF
        Dim vmin As vector = Nothing
        Dim vmid As vector = Nothing
        Dim vmax As vector = Nothing
        Dim vn As vector = Nothing
        h1 = Nothing
        h2 = Nothing
        ' Fills cs, ce, h1, h2 and s by reference; they are used later when mapping a height to a
        ' fill colour.
        GetBoundColorsForSurface(cs, ce, h1, h2, s)
        Dim count_triangles As Integer = 0
        Dim count_triangles_maxcount As Integer = m_arrSeries(0).Count
        ' VB array bounds are inclusive, so this holds Count + 1 slots, and slot 0 is never used.
        ' Triangles are stored from index 1, which the sort and draw loops below rely on.
        Dim sortTriangle() As tri = New tri(count_triangles_maxcount) {}

        ' INITIALIZE POINTS ARR
        Dim frz As Integer = m_arrDblSeries(0).Length - 1
        Try
            ' Each group of three consecutive points is one triangle. If the length is not a
            ' multiple of three, the last partial group indexes past the array and lands in the
            ' Catch below, after the earlier triangles are already stored.
            For i = 0 To frz Step 3
                ' triangle 1
                x = m_arrDblSeries(0)(i)(0)
                y = m_arrDblSeries(0)(i)(1)
                Dim z As Double = m_arrDblSeries(0)(i)(2)
                ' Maps data to axis space: x and z are scaled to the rectangle width and y to its
                ' height. For example, with min X 0, range X 10 and width 400, x = 5 gives
                ' XAxisStart + direction × 200.
                xa = (Me.m_XAxisStart + Me.m_XAxisDirection * (x - Me.m_dblSeriesMinX) / Me.m_dblSeriesRangeX * r.Width)
                ya = (Me.m_YAxisStart + Me.m_YAxisDirection * (((y - Me.m_dblSeriesMinY) / Me.m_dblSeriesRangeY) * r.Height))
                yb = (Me.m_ZAxisStart + Me.m_ZAxisDirection * ((z - Me.m_dblSeriesMinZ) / Me.m_dblSeriesRangeZ * r.Width))
                ' Both the projection and the vector transform take the mapped values in the order
                ' z, y, x.
                p0 = m_transformToXY(r, yb, ya, xa)
                vmin = Me.m_transformVector(yb, ya, xa)
                vt = y
                x2 = m_arrDblSeries(0)(i + 1)(0)
                y2 = m_arrDblSeries(0)(i + 1)(1)
                z2 = m_arrDblSeries(0)(i + 1)(2)
                xa = (Me.m_XAxisStart + Me.m_XAxisDirection * (x2 - Me.m_dblSeriesMinX) / Me.m_dblSeriesRangeX * r.Width)
                ya = (Me.m_YAxisStart + Me.m_YAxisDirection * (((y2 - Me.m_dblSeriesMinY) / Me.m_dblSeriesRangeY) * r.Height))
                yb = (Me.m_ZAxisStart + Me.m_ZAxisDirection * ((z2 - Me.m_dblSeriesMinZ) / Me.m_dblSeriesRangeZ * r.Width))
                p1 = m_transformToXY(r, yb, ya, xa)
                vmid = Me.m_transformVector(yb, ya, xa)
                vt = vt + y2
                x2 = m_arrDblSeries(0)(i + 2)(0)
                y2 = m_arrDblSeries(0)(i + 2)(1)
                z2 = m_arrDblSeries(0)(i + 2)(2)
                xa = (Me.m_XAxisStart + Me.m_XAxisDirection * (x2 - Me.m_dblSeriesMinX) / Me.m_dblSeriesRangeX * r.Width)
                ya = (Me.m_YAxisStart + Me.m_YAxisDirection * (((y2 - Me.m_dblSeriesMinY) / Me.m_dblSeriesRangeY) * r.Height))
                yb = (Me.m_ZAxisStart + Me.m_ZAxisDirection * ((z2 - Me.m_dblSeriesMinZ) / Me.m_dblSeriesRangeZ * r.Width))
                p2 = m_transformToXY(r, yb, ya, xa)
                vmax = Me.m_transformVector(yb, ya, xa)
                vt = vt + y2
                ' Normalises the mean of the three heights to 0..1 over the series Y range. For
                ' example, with min 0, range 10 and heights 2, 4, 6, the mean is 4, giving 0.4.
                vt = ((vt / 3 - m_dblSeriesMinY) / Me.m_dblSeriesRangeY)
                ' In wire-only mode no colour is computed and c keeps its previous value. It is
                ' never used for filling in that mode.
                If (Not m_SurfaceWireOnly) Then
                    c = GetColorForSurfaceValue01(vt, cs, ce, h2, h1)
                End If
                ' v1, v2 is the edge vector of the candivate triangle, so the normal to the triangle face is (cross product):
                Dim v1 As vector = vmax - vmin
                Dim v2 As vector = vmid - vmin
                Dim vcp As vector = v1 * v2 ' cross product
                ' The ONLY difference between CLOCKWISE and anticLockwise triangles is the Cross Product direction:
                ' in our case the correct cross-product direction for outward normal triangles must be positive,
                ' the cross product is pointing down the z-axe; therefore probably due the fact we are using a LEFT-HANDED
                ' coordinates system. This is different from the OpengGL direction
                If (vcp.z > 0) Then
                    ' visible triangle
                    count_triangles = count_triangles + 1
                    ' count_triangles is raised before the store, so the first visible triangle
                    ' goes into slot 1.
                    sortTriangle(count_triangles) = New tri
                    With sortTriangle(count_triangles)
                        .p0 = p0
                        .p1 = p1
                        .p2 = p2
                        ' The depth key is the mean transformed z of the three vertices, and the
                        ' sort below uses it.
                        .z = ((vmin.z + vmid.z + vmax.z) / 3)
                        .color = c
                        Dim strvalue As String = x.ToString(m_strValuesFormat) & ":" & y.ToString(m_strValuesFormat) & ":" & z.ToString(m_strValuesFormat)
                        ' The caption shows the first vertex's data values and is placed 15 pixels
                        ' above its projected point. Its z is set to the triangle depth so
                        ' captions can be ordered like triangles.
                        .vc = New ValueCaption(0, i, p0.x, p0.y - 15, strvalue, 0, p0.x, p0.y, 0, 0)
                        .vc.z = .z
                    End With
                End If
            Next i
        Catch ex As Exception
            ' Any failure while building triangles is reported in a message box. Drawing then goes
            ' on with the triangles gathered so far.
            MessageBox.Show(ex.ToString())
        End Try
        Dim k As Integer
        Dim t As tri
        ' An exchange sort into descending z, so the larger z is drawn first and the smaller z is
        ' painted over it. It takes O(n²) comparisons.
        For i = 1 To count_triangles - 1
            For k = i + 1 To count_triangles
                If (sortTriangle(i).z < sortTriangle(k).z) Then
                    t = sortTriangle(i)
                    sortTriangle(i) = sortTriangle(k)
                    sortTriangle(k) = t
                End If
            Next k
        Next i

        ' Sort the Value Captions (for the OnClick Event)
        m_vcc.SortByZ()
        ' This runs after m_vcc.SortByZ(), so captions added here are appended after that sort.
        For i = 1 To count_triangles
            With sortTriangle(i)
                If (Not Me.m_SurfaceWireOnly) Then
                    Using br As New SolidBrush(.color)
                        Me._g.FillPolygon(br, .p0, .p1, .p2)
                    End Using
                End If
                ' Every kept triangle gets an outline in series 0's pen, so wire-only mode shows
                ' just these edges.
                Me._g.drawpolygon(Me.m_arrSeriesLineStyle(0), .p0, .p1, .p2)
                If m_blnShowValues Or m_blnHotSpots Then
                    m_vcc.AddCaption(.vc)
                End If
            End With
        Next i

        ' The box is drawn last, on top of the surface.
        Me.m_DrawGridXYZ_Box(r, True)

    End Sub

    ''' <summary>
    ''' Lays out a grid of rows: an optional caption, an optional header row of item labels, one row
    ''' per series of every chart in m_Charts, and an optional extra row. The columns are the data
    ''' indexes in the visible range, with an optional legend column at the left.
    ''' </summary>
    Private Sub m_DrawDataTable(ByVal r As Rectangle)
        Dim g As Super2d3dGraph
        Dim i, n, ls As Long
        Dim j As Integer
        Dim k As Integer
        Dim lw As Double
        Dim blnHasLegendItems As Boolean
        Dim strVal As String
        Dim reg, reg2, regvc As Rectangle
        Dim rf As RectangleF
        Dim cn As Long
        Dim v As Double
        Dim count_of_series As Integer
        Dim lngItemsCount As Integer
        Dim maxw, mint As Long

        If m_lngNumX = 0 Then Exit Sub

        ' Recalculate start and end index if the StartIndex_CurrentValue > 0 (the rule is to keep the dataset "viewed"
        ' in the data table equal to the ViewStart/End Graph propertues(index)
        If (Me.m_DataTableStartIndex > 0) Then
            ' The configured start and last indexes are 1-based, with 0 meaning unset; they become
            ' 0-based and are clamped to series 0. For example, with Count 10, start 3 and last
            ' 20, the range is 2..9, which is 8 columns.
            m_DataTableStartIndex_CurrentValue = Math.Min(m_DataTableStartIndex - 1, Me.m_arrSeries(0).Count - 1)
        Else
            m_DataTableStartIndex_CurrentValue = 0
        End If
        If (Me.m_DataTableLastIndex > 0) Then
            m_DataTableLastIndex_CurrentValue = Math.Min(Me.m_arrSeries(0).Count - 1, Me.m_DataTableLastIndex - 1)
            ' The last index is never allowed before the start, so the table always has at least
            ' one column.
            m_DataTableLastIndex_CurrentValue = Math.Max(m_DataTableLastIndex_CurrentValue, m_DataTableStartIndex_CurrentValue)
        Else
            m_DataTableLastIndex_CurrentValue = Me.m_arrSeries(0).Count - 1
        End If

        lngItemsCount = Me.m_DataTableLastIndex_CurrentValue - m_DataTableStartIndex_CurrentValue + 1

        maxw = Me.m_intDataTableItemsMaxWidth()
        mint = Me.m_intDatatableLegendMaxWidth()

        ' resolve bug: items legend has item legend but does not show the color rectangle and align with series
        blnHasLegendItems = ((m_arrItemsLegend.Length > 0) And (m_blnItemsLegend Or m_blnIsPie))
        i = r.Top
        Dim sf As New StringFormat
        Dim x, y, w1 As Double
        Dim str1 As String
        ' A caption takes 30 pixels at the top; without one, a 10 pixel gap is left instead.
        If (Trim(m_strDataTableCaption) <> "") Then
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rf = New RectangleF(r.Left, r.Top + 5, r.Width, r.Height)
            Dim fvmax As New Font(Me.m_DataTableFont, FontStyle.Bold)
            Dim sf2 As SizeF = Me._g.MeasureString(Me.m_strDataTableCaption, fvmax)
            sf2.Width = sf2.Width + 10
            sf2.Height = sf2.Height + 6
            Dim rectTable2 As New RoundedRectangle(Me._g, New RectangleF(rf.Left + rf.Width / 2 - sf2.Width / 2, rf.Top - 3, sf2.Width, sf2.Height), 0.5!)
            rectTable2.Render(Color.Black, Me.m_DataTableBackColor)
            Me._g.DrawString(Me.m_strDataTableCaption, fvmax, New SolidBrush(Me.m_DataTableColor), rectTable2.Rect, sf)
            i = i + 30
        Else
            i = i + 10
        End If
        Dim sfval As New StringFormat
        sfval.Alignment = Me.m_ValuesAlignment
        sfval.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        ' Each data column is the widest item text plus 10 pixels of padding.
        lw = maxw + 10
        count_of_series = Me.m_intNumSeries
        ' The extra row is counted when splitting the height, so all rows share it evenly.
        If (m_DataTableAdditionalRowTitle <> "") Then
            count_of_series = count_of_series + 1
        End If
        ' The header row takes a share of the height only when there are legend items. For
        ' example, 200 pixels left with 3 rows plus a header gives ls = 50. The assignment to a
        ' Long rounds the quotient.
        If (blnHasLegendItems) Then
            ls = (r.Height - (i - r.Top)) / (count_of_series + 1)
        Else
            ls = (r.Height - (i - r.Top)) / (count_of_series)
        End If
        ' Pie columns are widened to fit a square swatch ls − 10 pixels wide in front of the
        ' label.
        If (Me.m_blnIsPie) Then
            lw = lw + ls - 10
        End If
        ' The legend column is 15 pixels of padding, plus the widest legend text, plus one row
        ' height for the colour swatch.
        w1 = lw * lngItemsCount
        If (Me.m_blnShowLegendInDatatable) Then
            w1 = w1 + 15 + mint + ls
        End If
        x = r.Left + r.Width / 2 - w1 / 2

        ' The table is centred, but its left edge never goes past the left margin. y keeps that
        ' left edge for the rest of the routine.
        If (x < Me.m_intMarginLeft) Then
            x = Me.m_intMarginLeft

        End If
        y = x
        ' DROP SHADOW
        reg2 = Rectangle.FromLTRB(y + 3, i + 3, y + w1 + 3, r.Bottom + 3)
        ' The shadow is the same rectangle offset by 3 pixels and drawn first, so the table
        ' background covers all of it except the right and bottom strips.
        Me._g.FillRectangle(New SolidBrush(Color.FromArgb(100, Color.Brown)), reg2)
        reg2 = Rectangle.FromLTRB(y, i, y + w1, r.Bottom)
        Me._g.FillRectangle(New SolidBrush(Me.m_DataTableBackColor), reg2)
        x = y
        ' One divider is drawn at the left edge of each data column, starting after the legend
        ' column when it is shown.
        If (Me.m_blnShowDividersX) Then
            If (Me.m_blnShowLegendInDatatable) Then
                x = x + 15 + mint + ls
            End If
            For n = 1 To lngItemsCount
                Me._g.DrawLine(Me.m_penBlack, x, i, x, r.Bottom)
                x = x + lw
            Next n
        End If
        If (blnHasLegendItems) Then
            x = y
            If (Me.m_blnShowLegendInDatatable) Then
                x = x + 15 + mint + ls
            End If
            reg = New Rectangle(y, i, w1, ls)
            Me._g.DrawRectangle(Me.m_penBlack, reg)
            ' Header labels stop at whichever runs out first, the legend items or the visible
            ' columns. Labels are taken from the start index onward.
            For n = Me.m_DataTableStartIndex_CurrentValue To Math.Min(UBound(Me.m_arrItemsLegend), Me.m_DataTableLastIndex_CurrentValue)
                ' In pie mode the header shows a swatch plus text. The swatch is filled only while
                ' n is within the colour array, although its border is always drawn.
                If (Me.m_blnIsPie) Then
                    reg = New Rectangle((x + 5), (i + 5), (ls - 10), (ls - 10))
                    If (n <= UBound(m_arrSeriesColor)) Then
                        Me._g.FillRectangle(Me.m_arrSeriesFillStyle(n), reg)
                    End If
                    Me._g.DrawRectangle(Me.m_penBlack, reg)
                    rf = New RectangleF(x + ls, i, lw, ls)


                Else
                    ' Non-pie labels are centred; the alignment goes back to Near after this loop.
                    sf.Alignment = StringAlignment.Center
                    rf = New RectangleF(x, i, lw, ls)
                End If
                Me._g.DrawString(Me.m_arrItemsLegend(n), Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sf)
                x = x + lw
            Next n
            i = i + ls
            sf.Alignment = StringAlignment.Near

        End If
        ' m_Charts is indexed from 1, and every series of every chart gets its own row.
        For j = 1 To Me.m_Charts.Count

            g = CType(m_Charts(j), Super2d3dGraph)
            For cn = 0 To UBound(g.Series)
                reg = New Rectangle(y, i, w1, ls)
                Me._g.DrawRectangle(Me.m_penBlack, reg)
                If (Me.m_blnShowLegendInDatatable) Then
                    reg = New Rectangle((y + 5), (i + 5), (ls - 10), (ls - 10))
                    ' A pie has one colour per item, so a series beyond them gets no swatch.
                    If cn <= UBound(g.SeriesColor) Then
                        Me._g.FillRectangle(g.SeriesFillStyle(cn), reg)
                        Me._g.DrawRectangle(New Pen(CType(g.SeriesColor(cn), Color), 2.0!), reg)
                    End If
                    rf = New RectangleF((reg.Left + ls), i, r.Width, ls)
                    If (cn < g.SeriesLegend.Length) Then
                        Me._g.DrawString(g.SeriesLegend(cn), Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sf)
                    End If
                    ' Values start after the legend column, which matches the header row and the
                    ' dividers.
                    x = y + 15 + mint + ls

                Else
                    x = y
                End If
                ' k is an absolute data index, so every series shows the same visible slice.
                For k = Me.m_DataTableStartIndex_CurrentValue To Me.m_DataTableLastIndex_CurrentValue

                    ' A series shorter than the range leaves blank cells. x still advances, so the
                    ' columns stay aligned.
                    If (k < g.Series(cn).Count) Then
                        Dim objValue As Object = g.Series(cn).Item(k)
                        If Not (objValue Is Nothing) Then
                            ' For array points, one value is chosen by chart style: candlestick
                            ' shows element 3 minus element 2, high-low-close shows element 2, and
                            ' high-low shows element 1 minus element 0. Any other style shows the
                            ' last element.
                            If (IsArray(objValue)) Then
                                Select Case g.Style
                                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                                        v = CDbl(objValue(3) - objValue(2))
                                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE
                                        v = CDbl(objValue(2))
                                    Case STYLE2D3D.STYLE2D_HIGHLOW
                                        v = CDbl(objValue(1) - objValue(0))
                                    Case Else
                                        v = CDbl(objValue(UBound(objValue)))
                                End Select
                            Else
                                v = CDbl(objValue)
                            End If
                            rf = New RectangleF(x, i, lw, ls)
                            strVal = v.ToString(m_strValuesFormat)
                            ' The highest check comes first, so a value meeting both limits, as in
                            ' a flat series, is marked as highest. Highest cells are yellow with
                            ' bold blue text; lowest cells are red with bold yellow text.
                            If v >= g.SeriesMaxY And g.MarkHighest Then
                                regvc = New Rectangle(rf.Left, rf.Top, rf.Width, rf.Height)
                                Me._g.FillRectangle(New SolidBrush(Color.Yellow), rf)
                                Dim fvmax As New Font(Me.m_DataTableFont, FontStyle.Bold)

                                Me._g.drawstring(strVal, fvmax, New SolidBrush(Color.Blue), rf, sfval)
                                fvmax.Dispose()
                                Me._g.DrawRectangle(New Pen(Color.Black, 2.0!), regvc)

                            ElseIf v <= g.SeriesMinY And g.MarkLowest Then
                                regvc = New Rectangle(rf.Left, rf.Top, rf.Width, rf.Height)
                                Me._g.FillRectangle(New SolidBrush(Color.Red), rf)
                                Dim fvmax As New Font(Me.m_DataTableFont, FontStyle.Bold)

                                Me._g.drawstring(strVal, fvmax, New SolidBrush(Color.Yellow), rf, sfval)
                                fvmax.Dispose()
                                Me._g.DrawRectangle(New Pen(Color.Black, 2.0!), regvc)
                            Else
                                Me._g.DrawString(strVal, Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sfval)
                            End If
                        End If
                    End If
                    ' Advances one column whether or not a value was drawn.
                    x = x + lw
                Next k
                i = i + ls
            Next cn
        Next j
        ' The extra row takes its labels from string values indexed by the same absolute k as the
        ' series.
        If (m_DataTableAdditionalRowTitle <> "") Then
            reg = New Rectangle(y, i, w1, ls)
            Me._g.DrawRectangle(Me.m_penBlack, reg)
            If (Me.m_blnShowLegendInDatatable) Then
                reg = New Rectangle((y + 5), (i + 5), (ls - 10), (ls - 10))
                rf = New RectangleF((reg.Left + ls), i, r.Width, ls)
                Me._g.DrawString(m_DataTableAdditionalRowTitle, Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sf)
                x = y + 15 + mint + ls

            Else
                x = y
            End If
            ' Values are left out while animating, and the row is not advanced then.
            If (Me.m_DataTableAdditionalRowValues IsNot Nothing And m_blnAnimating = False) Then
                For k = Me.m_DataTableStartIndex_CurrentValue To Me.m_DataTableLastIndex_CurrentValue
                    If (k < m_DataTableAdditionalRowValues.Length) Then
                        str1 = Me.m_DataTableAdditionalRowValues(k)
                        rf = New RectangleF(x, i, lw, ls)
                        Me._g.DrawString(str1, Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sfval)
                    End If
                    x = x + lw
                Next k

                i = i + ls
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws a fixed table with Start, End and Completed columns, each 100 pixels wide. It has one
    ''' row per item legend entry, filled from the matching point of series 0.
    ''' </summary>
    Private Sub m_DrawDataTableGantt(ByVal r As Rectangle)
        Dim i, w As Double
        Dim w2 As Long
        Dim rf As RectangleF
        Dim sf As StringFormat
        Dim x, y, yTop As Double

        Dim str1 As String
        Dim ls As Long
        Dim sn() As String
        Dim lngItemsCount As Integer
        Dim maxw As Long
        Dim j As Long
        If m_lngNumX = 0 Then Exit Sub

        ' These header labels are fixed and are not drawn from any property.
        ReDim sn(2)
        sn(0) = "Start"
        sn(1) = "End"
        sn(2) = "Completed"
        maxw = Me.m_intDataTableItemsMaxWidth()
        i = r.Top
        sf = New StringFormat
        ' Any failure stops the table where it is, and the exception is dropped without a report.
        Try
            If (Trim(m_strDataTableCaption) <> "") Then
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                rf = New RectangleF(r.Left, r.Top + 5, r.Width, r.Height)
                Dim fvmax As New Font(Me.m_DataTableFont, FontStyle.Bold)
                Dim sf2 As SizeF = Me._g.MeasureString(Me.m_strDataTableCaption, fvmax)
                sf2.Width = sf2.Width + 10
                sf2.Height = sf2.Height + 6
                Dim rectTable2 As New RoundedRectangle(Me._g, New RectangleF(rf.Left + rf.Width / 2 - sf2.Width / 2, rf.Top - 3, sf2.Width, sf2.Height), 0.5!)
                rectTable2.Render(Color.Black, Me.m_DataTableBackColor)
                Me._g.DrawString(Me.m_strDataTableCaption, fvmax, New SolidBrush(Me.m_DataTableColor), rectTable2.Rect, sf)
                i = i + 30
            Else
                i = i + 10
            End If


            Dim sfval As New StringFormat
            sfval.Alignment = Me.m_ValuesAlignment
            sfval.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center


            w2 = 100


            lngItemsCount = Me.m_arrItemsLegend.Length
            ' The height is split between the header row and one row per item legend entry.
            ls = (r.Height - (i - r.Top)) / (lngItemsCount + 1)

            w = w2 * 3
            ' The total width is the three fixed columns plus a legend column, sized as in the
            ' general table but measured by the item text width.
            w = w + 15 + maxw + ls

            x = r.Left + r.Width / 2 - w / 2

            If (x < Me.m_intMarginLeft) Then
                x = Me.m_intMarginLeft

            End If
            y = x
            ' DROP SHADOW
            Dim r2 As Rectangle = Rectangle.FromLTRB(y + 3, i + 3, y + w + 3, i + ls * (lngItemsCount + 1) + 3)
            ' Unlike the general table, the height here is exactly the rows drawn, not the full
            ' rectangle.
            Me._g.FillRectangle(New SolidBrush(Color.FromArgb(100, Color.Brown)), r2)

            ' DRAW TABLE
            Dim r1 As Rectangle = Rectangle.FromLTRB(y, i, y + w, i + ls * (lngItemsCount + 1))
            Me._g.FillRectangle(New SolidBrush(Me.m_DataTableBackColor), r1)

            x = y
            If (Me.m_blnShowDividersX) Then

                ' always true
                If (True) Then
                    x = x + 15 + maxw + ls

                End If
                ' Draws exactly three dividers, one at the left edge of each fixed column.
                j = 1
                Do


                    Me._g.DrawLine(Me.m_penBlack, x, i, x, i + ls * (lngItemsCount + 1))
                    x = x + w2
                    j = j + 1
                Loop While (j <= 3)
            End If

            x = y
            ' always true
            If (True) Then
                x = x + 15 + maxw + ls

            End If
            Dim rect As Rectangle = New Rectangle(y, i, w, ls)
            Me._g.DrawRectangle(Me.m_penBlack, rect)


            For j = 0 To sn.Length - 1
                rf = New RectangleF(x, i, w2, ls)
                Me._g.DrawString(sn(j), Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sf)
                x = x + w2
            Next j

            sf.Alignment = StringAlignment.Near
            yTop = i
            ' Item j uses legend entry j − 1 and point j − 1 of series 0, so the legend must not
            ' be longer than the series.
            For j = 1 To Me.m_arrItemsLegend.Length

                i = yTop + j * ls

                ' Each row is offset 1 pixel down from its text band.
                rect = New Rectangle(y, i + 1, w, ls)
                Me._g.DrawRectangle(Me.m_penBlack, rect)
                rf = New RectangleF(rect.Left + 5, i, r.Width, ls)
                Me._g.DrawString(Me.m_arrItemsLegend(j - 1), Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sf)
                x = y + 15 + maxw + ls
                rf = New RectangleF(x, i, w2, ls)
                ' Elements 0 and 1 are converted to dates and shown in the short date pattern of
                ' the current culture.
                str1 = CDate(Me.m_arrSeries(0)(j - 1)(0)).ToString("d")
                Me._g.DrawString(str1, Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sfval)
                x = x + w2
                rf = New RectangleF(x, i, w2, ls)
                str1 = CDate(Me.m_arrSeries(0)(j - 1)(1)).ToString("d")
                Me._g.DrawString(str1, Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sfval)
                x = x + w2
                rf = New RectangleF(x, i, w2, ls)
                ' Element 2 is a fraction shown as a whole percentage, so 0.75 appears as 75
                ' percent.
                str1 = CDbl(Me.m_arrSeries(0)(j - 1)(2)).ToString("p0")
                Me._g.DrawString(str1, Me.m_DataTableFont, New SolidBrush(Me.m_DataTableColor), rf, sfval)

            Next j
        Catch ex As Exception
        End Try

    End Sub

End Class
