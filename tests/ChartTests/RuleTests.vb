''' <summary>The rules the jobs rest on: scales, hit testing, selection moves and the grid layouts.</summary>
Public Class ScaleRules
    ''' <summary>
    ''' The calculated Y limits as {minimum, maximum}, so tests compare them with a single array.
    ''' </summary>
    Private Shared Function Scale(ByVal c As Super2d3dGraph) As Double()
        Return {c.YAxisScaleMinimumCalculated, c.YAxisScaleMaximumCalculated}
    End Function

    <Fact>
    Public Sub AutomaticScalesSpanTheDataOrStartAtZero()
        ' The automatic scale spans all series: the values 2, 8, 5 and 3 give 2 to 8.
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {2, 8}, {5, 3})
        Assert.Equal({2.0, 8}, Scale(c))
        c.YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO
        Assert.Equal({0.0, 8}, Scale(c))
        ' A chart given an empty series takes it without throwing and draws no columns.
        Assert.Equal(0, New TestChart(STYLE2D3D.STYLE2D_BAR, New Double() {}).m_lngNumX)
        ' A gauge whose minimum starts at zero takes its maximum from its values.
        Dim g As New Super2d3dGraph With {.Size = New Size(400, 300), .Style = STYLE2D3D.STYLE2D_GAUGE, .YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO}
        ' Values 3 and 8 on a gauge with a zero minimum give limits of 0 to 8 for gauge 0.
        Dim sf As New SeriesFactory
        sf.NewSerie() : sf.AddValue(3) : sf.AddValue(8)
        sf.ApplyTo(g)
        Assert.Equal({0.0, 8}, {g.m_GaugesMin(0), g.m_GaugesMax(0)})
    End Sub

    <Fact>
    Public Sub AFixedScaleKeepsItsLimits()
        ' The data, 2 to 8, lies inside the fixed limits of 1 to 30, which are kept rather than
        ' narrowed to the data.
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {2, 8})
        c.YAxisScaleMinimum = 1
        c.YAxisScaleMaximum = 30
        c.YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        Assert.Equal({1.0, 30}, Scale(c))
    End Sub

    <Fact>
    Public Sub XYZChartsScaleEachAxis()
        Dim c As New Super2d3dGraph With {.Size = New Size(400, 300), .Style = STYLE2D3D.STYLE3D_XYZ_SCATTER}
        Dim sf As New SeriesFactory
        ' Points (1, 5, 2) and (4, -1, 9) give x from 1 to 4, y from -1 to 5 and z from 2 to 9,
        ' the exact data range.
        sf.NewSerie() : sf.AddPoint(1, 5, 2) : sf.AddPoint(4, -1, 9)
        sf.ApplyTo(c)
        Assert.Equal({1.0, 4, -1, 5, 2, 9}, {c.XAxisScaleMinimumCalculated, c.XAxisScaleMaximumCalculated, c.YAxisScaleMinimumCalculated, c.YAxisScaleMaximumCalculated, c.ZAxisScaleMinimumCalculated, c.ZAxisScaleMaximumCalculated})
        ' An empty series between two others is left out.
        sf.NewSerie() : sf.NewSerie() : sf.AddPoint(2, 20, 3) : sf.AddPoint(3, 7, 4)
        sf.ApplyTo(c)
        Assert.Equal({1.0, 4, -1, 20, 2, 9}, {c.XAxisScaleMinimumCalculated, c.XAxisScaleMaximumCalculated, c.YAxisScaleMinimumCalculated, c.YAxisScaleMaximumCalculated, c.ZAxisScaleMinimumCalculated, c.ZAxisScaleMaximumCalculated})
    End Sub
End Class

''' <summary>Where a style draws its values, whatever the plot area's shape or the number of points.</summary>
Public Class DrawingRules
    <Fact>
    Public Sub ADoughnutTallerThanWideIsDrawnInsideThePlotArea()
        ' A plot area 300 wide and 500 high; each slice's bounds must stay within it, give or take
        ' one pixel, on the left, the right and the top.
        Dim c As New TestChart(STYLE2D3D.STYLE2D_DOUGHNUT, {3, 5, 2}) With {.Size = New Size(300, 500), .ShowValues = True}
        c.RefreshChart()
        Dim r = c.ChartInnerRectangle
        For i = 0 To 2
            Dim b = c.m_vcc.GetByItemIndex(0, i).PATH.GetBounds()
            Assert.InRange(b.Left, r.Left - 1, r.Right + 1)
            Assert.InRange(b.Right, r.Left - 1, r.Right + 1)
            Assert.InRange(b.Top, r.Top - 1, r.Bottom + 1)
        Next
    End Sub

    <Fact>
    Public Sub ASurfaceFaceIsColouredByItsFourCorners()
        Dim c As New Super2d3dGraph With {.Size = New Size(400, 300), .Style = STYLE2D3D.STYLE3D_XYZ_SURFACE}
        ' Five colours from bottom to top, with blue the top colour.
        c.m_SurfaceGradientType = SURFACE_GRADIENT_TYPE.LIST_OF_COLORS_LINEAR_GRADIENT
        c.m_arrSurfaceGradientColors.AddRange({Color.Red, Color.Red, Color.Red, Color.Lime, Color.Blue})
        Dim sf As New SeriesFactory
        ' Each series is one row of the surface at a fixed z; heights 0, 10, 10 and 10, 10, 10
        ' give one face between x = 2 and 3 with all four corners at 10, the maximum, while the
        ' face between x = 1 and 2 has a corner at 0.
        sf.NewSerie() : sf.AddPoint(1, 0, 1) : sf.AddPoint(2, 10, 1) : sf.AddPoint(3, 10, 1)
        sf.NewSerie() : sf.AddPoint(1, 10, 2) : sf.AddPoint(2, 10, 2) : sf.AddPoint(3, 10, 2)
        sf.ApplyTo(c)
        ' Only the face with all four corners at the top takes the top colour.
        Dim img As Bitmap = c.Image
        Assert.Contains(Color.Blue.ToArgb, Enumerable.Range(0, img.Width * img.Height).Select(Function(i) img.GetPixel(i Mod img.Width, i \ img.Width).ToArgb))
    End Sub

    <Fact>
    Public Sub A3DLineWithOnePointIsDrawn()
        Dim c As New TestChart(STYLE2D3D.STYLE3D_LINE, {5}) With {.ShowValues = True}
        c.RefreshChart()
        ' A caption for the single value shows that the line was drawn, even with only one point.
        Assert.NotNull(c.m_vcc.GetByItemIndex(0, 0))
    End Sub

    <Fact>
    Public Sub AResizedCompositeChartIsDrawnAgain()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {3, 5, 2})
        c.ChartAdd(New TestChart(STYLE2D3D.STYLE2D_LINE, {1, 9, 1}))
        c.RefreshChart()
        ' After the resize the composite chart must be drawn again at the new size, so the image
        ' width follows it.
        c.Size = New Size(500, 350)
        c.RefreshChart()
        Assert.Equal(500, c.Image.Width)
    End Sub

    ''' <summary>A single item with set x dividers and rotated labels is drawn (a zero label stride hung it).</summary>
    <Fact>
    Public Sub RotatedLabelsOfASingleItemAreDrawn()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {5}) With {.ShowXAxis = True, .XAxisDividersCount = 2}
        ' The setter runs on another thread with a 10-second limit, so a hang fails the test
        ' instead of stopping the test run.
        Assert.True(Threading.Tasks.Task.Run(Sub() c.XAxisLabelsRotated = True).Wait(10000))
    End Sub

    <Fact>
    Public Sub EveryDateDividerGetsItsLabel()
        ' Five consecutive days with a yyyy-MM-dd format; each label must appear in the SVG as a
        ' whole text node between > and <.
        Dim c As New Super2d3dGraph With {.Size = New Size(800, 600), .Style = STYLE2D3D.STYLE2D_XY_DATETIME, .XAxisNumericFormat = "yyyy-MM-dd", .ShowXAxis = True}
        Dim sf As New SeriesFactory
        sf.NewSerie()
        For i = 0 To 4
            sf.AddDateTimeValue(New Date(2020, 1, 1).AddDays(i), i + 1)
        Next
        sf.ApplyTo(c)
        Dim svg = c.CreateSVG(True)
        Assert.Equal(5, Enumerable.Range(0, 5).Count(Function(d) svg.Contains(">" & New Date(2020, 1, 1).AddDays(d).ToString("yyyy-MM-dd") & "<")))
    End Sub

    ''' <summary>A task given without its progress still takes its row, so the next task keeps its own.</summary>
    <Fact>
    Public Sub AGanttTaskWithoutProgressKeepsTheNextTasksInTheirRows()
        ' Builds a Gantt chart whose second task comes from the given array and returns the
        ' rectangle of the third task.
        Dim rowOfThird = Function(second As Object())
                             Dim c As New Super2d3dGraph With {.Size = New Size(400, 300), .Style = STYLE2D3D.STYLE2D_GANTT, .XAxisNumericFormat = "d", .HotSpotsEnabled = True}
                             Dim sf As New SeriesFactory
                             sf.NewSerie()
                             sf.AddTask(Date.Today, Date.Today.AddDays(1), 0.5)
                             sf.AddTask(second)
                             sf.AddTask(Date.Today.AddDays(1), Date.Today.AddDays(3), 0.5)
                             sf.ApplyTo(c)
                             Return c.m_vcc.GetByItemIndex(0, 2).RECT
                         End Function
        ' The same rectangle whether the second task has its progress or not means the task
        ' without progress still took its row.
        Assert.Equal(rowOfThird({Date.Today, Date.Today.AddDays(2), 0.5}), rowOfThird({Date.Today, Date.Today.AddDays(2)}))
    End Sub
End Class

Public Class HitTestRules
    Private Shared Function Renderer() As ValueCaptionRenderer
        ' Captions: one holding the value 9 at (50, 50); series 0, items 0 and 1 at (10, 10) and
        ' (14, 10); series 1 at (100, 100) with a zone from 90 to 110.
        Dim r As New ValueCaptionRenderer(Nothing, False, 0, 5)
        r.AddCaption(New ValueCaption(2, 0, 50, 50, 9.0))
        r.AddCaption(New ValueCaption(0, 0, 10, 10, 1.0))
        r.AddCaption(New ValueCaption(0, 1, 14, 10, 2.0))
        Dim shaped As New ValueCaption(1, 0, 100, 100, 3.0)
        shaped.AddZoneRectangle(New RectangleF(90, 90, 20, 20))
        r.AddCaption(shaped)
        Return r
    End Function

    <Fact>
    Public Sub APositivePrecisionTakesTheFirstPointStrictlyWithinIt()
        ' (10, 10) is 3 away and was added before (14, 10), which is only 1 away, so item 0 wins.
        Assert.Equal(0, Renderer.HitTest(13, 10, 4).itemIndex)
        ' From (10, 14) the point (10, 10) is exactly 4 away, not strictly within 4, and (14, 10)
        ' is about 5.7 away, so nothing is hit.
        Assert.Null(Renderer.HitTest(10, 14, 4))
    End Sub

    <Fact>
    Public Sub ANegativePrecisionTakesTheNearestPoint()
        ' With a negative precision the nearest point wins: (14, 10) at 1 beats (10, 10) at 3.
        Assert.Equal(1, Renderer.HitTest(13, 10, -4).itemIndex)
    End Sub

    <Fact>
    Public Sub AZoneMatchesAnywhereInside()
        ' (108, 92) is more than 1 from the point (100, 100) but lies inside its zone, so series 1
        ' is hit.
        Assert.Equal(1, Renderer.HitTest(108, 92, 1).seriesIndex)
    End Sub

    <Fact>
    Public Sub AValueOutsideTheRendererRangeIsNeverHit()
        ' An exact hit on the caption holding 9 still returns Nothing.
        Assert.Null(Renderer.HitTest(50, 50, 3))
    End Sub
End Class

Public Class SelectionRules
    ''' <summary>
    ''' Two series of three values; the selection starts at the last item of series 1, and the first
    ''' selected value after the move is returned as "series,item".
    ''' </summary>
    Private Shared Function Selected(ByVal move As Action(Of TestChart)) As String
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {1, 2, 3}, {4, 5, 6})
        c.RefreshChart()
        c.SelectionAddItem(1, 2)
        move(c)
        Dim vc As ValueCaption = c.SelectionItems(0)
        Return vc.seriesIndex & "," & vc.itemIndex
    End Function

    <Fact>
    Public Sub MovesPastTheEndWrapOrStop()
        ' Moving right from (1, 2) gives (0, 2) when wrap is True and stays at (1, 2) when it is
        ' False; moving up with wrap gives (1, 0).
        Assert.Equal("0,2", Selected(Sub(c) c.SelectionMoveRight(1, True)))
        Assert.Equal("1,2", Selected(Sub(c) c.SelectionMoveRight(1, False)))
        Assert.Equal("1,0", Selected(Sub(c) c.SelectionMoveUp(1, True)))
    End Sub

    <Fact>
    Public Sub ChangesOfSelectedValuesAreHeldWithinTheCaps()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {1, 2, 3})
        c.RefreshChart()
        c.SelectionAddItem(0, 0)
        c.SelectionAddItem(0, 2)
        ' Items 0 and 2 are multiplied by 4: 1 becomes 4, while 3 × 4 = 12 is held at the cap of
        ' 10; item 1, unselected, keeps its 2.
        c.SelectionOpMultiply(1, 4, 0, 0, 0, 10)
        Assert.Equal({4.0, 2, 10}, c.Values(0))
    End Sub

    <Fact>
    Public Sub ReducingKeepsAPointWhoseFourNeighboursAreSelected()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {1, 2, 3}, {4, 5, 6}, {7, 8, 9})
        c.RefreshChart()
        ' The first pass selects all nine values and the second all but (1, 0); the selection is
        ' cleared between passes.
        For Each without In {"", "1,0"}
            For i = 0 To 8
                ' Index i runs over the 3 × 3 grid: series i \ 3, item i Mod 3.
                If i \ 3 & "," & i Mod 3 <> without Then c.SelectionAddItem(i \ 3, i Mod 3)
            Next
            c.SelectionReduce()
            ' With all nine selected, only (1, 1) has all four neighbours selected, so it alone
            ' stays; without (1, 0) no value keeps all four, and nothing is left.
            Assert.Equal(If(without = "", "1,1", ""), String.Join(";", c.SelectionItems.Cast(Of ValueCaption).Select(Function(v) v.seriesIndex & "," & v.itemIndex)))
            c.SelectionClear()
        Next
    End Sub
End Class

Public Class DataSourceRules
    Private Shared Function Grid() As DataGridView
        ' Three columns headed 1, 2, 3, and rows 1-2-3, 11-12-13, 21-22-23 with row headers 5, 6,
        ' 7; column 1 and row 1 are hidden.
        Dim g As New DataGridView With {.AllowUserToAddRows = False}
        For Each h In {"1", "2", "3"}
            g.Columns.Add(h, h)
        Next
        For r = 0 To 2
            g.Rows.Add(r * 10 + 1, r * 10 + 2, r * 10 + 3)
            g.Rows(r).HeaderCell.Value = CStr(r + 5)
        Next
        g.Columns(1).Visible = False
        g.Rows(1).Visible = False
        Return g
    End Function

    <Fact>
    Public Sub CellValuesMakeAVisibleColumnASeries()
        Dim sf As New SeriesFactory
        sf.AddDataFromSource(Grid, DATASOURCE_SCHEME.CELL_VALUES)
        ' The visible columns 0 and 2 become series, each with the visible rows 0 and 2: "1,21"
        ' and "3,23".
        Assert.Equal({"1,21", "3,23"}, sf.Series.Select(Function(s) String.Join(",", s.ToArray)))
    End Sub

    <Fact>
    Public Sub HeadersGiveXAndZOfAVisibleRowsPoints()
        Dim sf As New SeriesFactory
        sf.AddDataFromSource(Grid, DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS)
        ' Each visible row becomes a series of (x, y, z) points, with x from the column header, y
        ' from the cell and z from the row header: row 0 gives (1, 1, 5) and (3, 3, 5).
        Assert.Equal({"1 1 5;3 3 5", "1 21 7;3 23 7"}, sf.Series.Select(Function(s) String.Join(";", s.Cast(Of Double()).Select(Function(p) String.Join(" ", p)))))
    End Sub

    <Fact>
    Public Sub TooltipsAndColoursFollowSeriesSetAsAWhole()
        Dim sf As New SeriesFactory
        ' Series set as a whole, one with one value and one with two.
        sf.Series = {New ArrayList From {1.0}, New ArrayList From {2.0, 3.0}}
        sf.AddToolTip("a")
        sf.ItemColor(Color.Red)
        ' Series 1 must get one tooltip entry per value, each "$$".
        Assert.Equal({"$$", "$$"}, sf.ToolTips(1).Cast(Of String))
    End Sub

    <Fact>
    Public Sub OnlyAGridIsASource()
        ' A ListBox is not accepted as a data source, and the call throws.
        Assert.Throws(Of Exception)(Sub() Call New SeriesFactory().AddDataFromSource(New ListBox, DATASOURCE_SCHEME.CELL_VALUES))
    End Sub
End Class
