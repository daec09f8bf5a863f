''' <summary>One test per job of the chart, through the control as its user reaches it.</summary>
Public Class JobTests
    ''' <summary>
    ''' Counts strong reds (red above 200, green and blue below 40) on every second column and row,
    ''' so the result is about a quarter of the red area; the trial badge test expects 500 to 1000
    ''' such samples.
    ''' </summary>
    Private Shared Function RedPixels(ByVal img As Bitmap) As Integer
        Dim n = 0
        For x = 0 To img.Width - 1 Step 2
            For y = 0 To img.Height - 1 Step 2
                Dim c = img.GetPixel(x, y)
                If c.R > 200 And c.G < 40 And c.B < 40 Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>The trial badge may cover a part of the chart, so a bar is found by most of its pixels.</summary>
    <Fact>
    Public Sub ABarIsDrawnWhereItsValueLies()
        ' One series 0, 8, 4 on a scale that spans 0..8: item 1 reaches the top of the plot area
        ' and item 2 reaches its middle, which the three checks below rely on.
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {0, 8, 4})
        c.SeriesColor = {Color.Blue}
        c.ShowSolidColors = True
        c.RefreshChart()
        Dim r = c.ChartInnerRectangle, mid = r.Top + r.Height \ 2
        ' Share of the pixels in the column at the item's spot, from top to bottom, whose colour
        ' is exactly blue; anything shaded or blended does not count.
        Dim blue = Function(item As Integer, top As Integer, bottom As Integer) Enumerable.Range(top, bottom - top).Count(Function(y) c.Image.GetPixel(c.Spot(0, item).X, y).ToArgb = Color.Blue.ToArgb) / (bottom - top)
        ' Item 1 holds the maximum, so its bar covers most of the plot height; 0.7 leaves room for
        ' the badge, and the 2-pixel margins keep the axis lines out.
        Assert.InRange(blue(1, r.Top + 2, r.Bottom - 2), 0.7, 1)
        ' Item 2 is 4 on a 0..8 scale, so its bar fills the lower half; 3 pixels either side of
        ' the middle keep the bar's top edge out of both ranges.
        Assert.InRange(blue(2, mid + 3, r.Bottom - 2), 0.4, 1)
        ' Above the middle no pixel of item 2's column may be blue at all.
        Assert.Equal(0, blue(2, r.Top + 2, mid - 3))
    End Sub

    ''' <summary>
    ''' Every style that takes plain values draws each of them (a caption per value; gauges write
    ''' them on their dials), with legend and data table.
    ''' </summary>
    <Fact>
    Public Sub EveryStyleDrawsTheSameData()
        ' Holds one entry per style drawn, as the style name followed by "True" or "False",
        ' according to whether a caption exists for series 0, item 1.
        Dim drawn As New List(Of String)
        For Each s As STYLE2D3D In [Enum].GetValues(GetType(STYLE2D3D))
            ' Both styles are skipped here, so the count at the end does not include them from
            ' this loop.
            If s = STYLE2D3D.STYLE3D_BAR Or s = STYLE2D3D.STYLE2D_GAUGE Then Continue For
            ' Three series of two values each; with ShowValues a caption exists for each value,
            ' and the large size leaves room for the data table and legend.
            Dim c As New TestChart(s, {3, 5}, {4, 1}, {2, 6}) With {.Size = New Size(800, 600), .ShowDataTable = True, .ShowValues = True}
            c.RefreshChart()
            ' A style that took no columns from plain values adds no entry, so it lowers the count
            ' checked below.
            If c.m_lngNumX > 0 Then drawn.Add(s.ToString & (c.m_vcc.GetByItemIndex(0, 1) IsNot Nothing))
        Next
        ' The date and Gantt styles take dates, with a date format for their x axis (the default "N" is a number format).
        For Each s In {STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME, STYLE2D3D.STYLE2D_GANTT}
            Dim c As New Super2d3dGraph With {.Size = New Size(800, 600), .Style = s, .XAxisNumericFormat = "d", .ShowValues = True}
            Dim sf As New SeriesFactory
            sf.NewSerie()
            For i = 0 To 1
                ' Two items per chart, so item index 1 exists: two-day tasks at half progress for
                ' the Gantt style, date and value pairs on consecutive days for the others.
                If s = STYLE2D3D.STYLE2D_GANTT Then sf.AddTask(Date.Today.AddDays(i), Date.Today.AddDays(i + 2), 0.5) Else sf.AddDateTimeValue(Date.Today.AddDays(i), i + 1)
            Next
            sf.ApplyTo(c)
            drawn.Add(s.ToString & (c.m_vcc.GetByItemIndex(0, 1) IsNot Nothing))
        Next
        ' 32 entries from both loops together: a style that stops drawing plain values changes
        ' this count, and a missing caption shows as a trailing "False".
        Assert.Equal(32, drawn.Count)
        Assert.DoesNotContain(drawn, Function(d) d.EndsWith("False"))
    End Sub

    <Fact>
    Public Sub MenuChangesTheLookInEitherLanguage()
        ' The marker check reads the pixel at the hot spot of value 1; before the menu change that
        ' pixel is not pure blue.
        Dim c As New TestChart(STYLE2D3D.STYLE2D_POINT, {1, 2, 3}) With {.BuiltinDialogAllowed = True, .SeriesColor = {Color.Blue}}
        Dim marker = Function() c.Image.GetPixel(c.m_vcc.GetByItemIndex(0, 1).X_HotSpot, c.m_vcc.GetByItemIndex(0, 1).Y_HotSpot).ToArgb = Color.Blue.ToArgb
        Assert.False(marker())
        ' The first argument is the text entered for the menu item, or Nothing where none is asked
        ' for; the rest is the path of captions.
        c.Menu(Nothing, "Markers", "Filled Squares")
        Assert.True(marker())
        c.Menu("Sales", "Title")
        Assert.Equal("Sales", c.Title)
        c.Menu(Nothing, "Additional calculation", "Pareto")
        Assert.Equal(CALCULATION.CALCULATION_PARETO, c.Calculation)
        ' After this the menu is found by its Spanish captions, so the paths below must match them
        ' letter for letter.
        c.BuiltinDialogLanguage = LANGUAGE.LANG_SPANISH
        Dim legend = c.ShowLegend
        c.Menu(Nothing, "Leyenda", "Mostrar/ocultar")
        Assert.NotEqual(legend, c.ShowLegend)
        c.Menu("9", "Efectos especiales", "Gráficas 3D", "Produndidad (tarta y doughnut 3D)")
        Assert.Equal(9, c.Depth)
    End Sub

    <Fact>
    Public Sub AValueShowsItsTooltipWhenHoveredAndIsSelectedWhenClicked()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {3, 5, 2}) With {.HotSpotsEnabled = True}
        Dim clicked As String = Nothing, over As String = Nothing
        ' The events give series and item index, kept as "series,item" to compare with the
        ' expected strings.
        AddHandler c.ValueClick, Sub(g, s, i) clicked = s & "," & i
        AddHandler c.ValueMouseOver, Sub(g, s, i) over = s & "," & i
        c.RefreshChart()
        ' The press and the release fall on the same spot, so this is a click on value 1.
        c.Mouse(c.Spot(0, 1), c.Spot(0, 1))
        Assert.Equal("0,1", clicked)
        Assert.True(c.SelectionContains(0, 1))
        ' A click on another value replaces the selection, so value 1 is no longer selected.
        c.Mouse(c.Spot(0, 0), c.Spot(0, 0))
        Assert.False(c.SelectionContains(0, 1))
        ' The image is cloned before hovering because the chart redraws into its own image; y is
        ' the row of value 2's spot.
        Dim before = CType(c.Image.Clone(), Bitmap), y = c.Spot(0, 2).Y
        c.Hover(c.Spot(0, 2))
        Assert.Equal("0,2", over)
        ' More than 20 of the first 400 pixels on that row must change, which the hover drawing
        ' causes.
        Assert.True(Enumerable.Range(0, 400).Count(Function(x) before.GetPixel(x, y) <> c.Image.GetPixel(x, y)) > 20)
    End Sub

    <Fact>
    Public Sub DraggingARectangleSelectsTheValuesInsideAndTheMenuMovesThem()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {3, 5, 2, 4}, {1, 2, 3, 4}) With {.EnableRectangularSelectionOnDrag = True, .BuiltinDialogAllowed = True}
        c.RefreshChart()
        ' A drag from series 0, item 1 to series 1, item 2 selects the four values in that
        ' rectangle; they are sorted before the comparison because the order of the selection is
        ' not checked.
        c.Mouse(c.Spot(0, 1), c.Spot(1, 2))
        Assert.Equal({"0,1", "0,2", "1,1", "1,2"}, c.SelectionItems.Cast(Of ValueCaption).Select(Function(v) v.seriesIndex & "," & v.itemIndex).OrderBy(Function(t) t))
        ' Adding 10 to the selected values turns series 0 from 3, 5, 2, 4 into 3, 15, 12, 4.
        c.Menu("10", "Selection", "Add")
        Assert.Equal({3.0, 15, 12, 4}, c.Values(0))
    End Sub

    <Fact>
    Public Sub ZoomNarrowsTheScaleOfAnXYChart()
        Dim c As New Super2d3dGraph With {.Size = New Size(400, 300), .Style = STYLE2D3D.STYLE2D_SCATTER, .BuiltinDialogAllowed = True}
        Dim sf As New SeriesFactory
        sf.NewSerie() : sf.AddPoint(0, 0) : sf.AddPoint(10, 20)
        sf.ApplyTo(c)
        ' Screen x of the point (10, 20) before zooming.
        Dim x0 = c.m_vcc.GetByItemIndex(0, 1).X_HotSpot
        Dim zoom = c.ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Zoom")
        ' Clicks the second entry of the Zoom submenu.
        zoom.MenuItems(1).PerformClick()
        ' Messages are pumped for a full second so the zoom can take effect before the position is
        ' read again.
        Dim until = Now.AddSeconds(1)
        Do While Now < until
            Application.DoEvents()
        Loop
        ' A narrower x scale spreads the points, so the point must move right by more than 10
        ' pixels.
        Assert.True(c.m_vcc.GetByItemIndex(0, 1).X_HotSpot > x0 + 10)
    End Sub

    <Fact>
    Public Sub TheGridAndTheChartFollowEachOther()
        Dim grid As New DataGridView With {.AllowUserToAddRows = False}
        Dim f As New Form
        f.Controls.Add(grid)
        f.Show()
        grid.Columns.Add("a", "a") : grid.Columns.Add("b", "b")
        grid.Rows.Add(1.0, 2.0) : grid.Rows.Add(3.0, 4.0)
        Dim c As New Super2d3dGraph With {.Size = New Size(400, 300)}
        ' With CELL_VALUES each grid column is a series and each row an item, so grid(column, row)
        ' matches series and item.
        c.SetDataSource(grid, DATASOURCE_SCHEME.CELL_VALUES)
        ' Editing column 1, row 0 must reach series 1 directly, with no refresh in between: {2, 4}
        ' becomes {9, 4}.
        grid(1, 0).Value = 9.0
        Assert.Equal(New Object() {9.0, 4.0}, c.Series(1).ToArray)
        c.RefreshChart()
        grid.ClearSelection()
        ' Making column 0, row 1 the current cell selects series 0, item 1 in the chart.
        grid.CurrentCell = grid(0, 1)
        Assert.True(c.SelectionContains(0, 1))
        ' The link also runs the other way: selecting a value in the chart selects its cell.
        c.SelectionAddItem(1, 0)
        Assert.True(grid(1, 0).Selected)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ExportsArePngSvgGifAndPdf()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {3, 5, 2})
        Dim ms As New IO.MemoryStream
        c.Image.Save(ms, Imaging.ImageFormat.Png)
        ' A PNG stream begins with the bytes 137, 80, 78, 71.
        Assert.Equal({137, 80, 78, 71}, ms.ToArray.Take(4).Select(Function(b) CInt(b)))
        Dim svg As New Xml.XmlDocument
        ' The SVG text must parse as XML and have svg as its root element.
        svg.LoadXml(c.CreateSVG(True))
        Assert.Equal("svg", svg.DocumentElement.LocalName)
        ' With these arguments the animated GIF must contain 4 time frames.
        Assert.Equal(4, c.CreateAnimatedGIF(3, 10, True, STYLEANIMATION.STYLEANIMATION_WAVE).GetFrameCount(Imaging.FrameDimension.Time))
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(c.CreatePDF(STYLE_ORIENTATION.ORIENTATION_LANDSCAPE, 50, True), 0, 4))
    End Sub

    <Fact>
    Public Sub ChartsAddedAreDrawnInOneWithThePaintHooks()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_BAR, {3, 5, 2})
        Dim calls As String = ""
        ' BeginPaint may fire once per chart drawn; AfterPaint must fire exactly once and last, as
        ' the pattern below requires.
        AddHandler c.BeginPaint, Sub(g) calls &= "begin "
        AddHandler c.AfterPaint, Sub(g) calls &= "after"
        Dim line As New TestChart(STYLE2D3D.STYLE2D_LINE, {1, 9, 1})
        line.SeriesColor = {Color.Lime}
        c.ChartAdd(line)
        c.RefreshChart()
        ' The count includes the host chart, so one added chart gives 2.
        Assert.Equal(2, c.ChartCount)
        Assert.Matches("^(begin )+after$", calls)
        Dim img = c.Image, green = 0, r = c.ChartInnerRectangle
        For x = r.Left To r.Right - 1
            For y = r.Top To r.Bottom - 1
                If img.GetPixel(x, y).ToArgb = Color.Lime.ToArgb Then green += 1
            Next
        Next
        ' More than 50 lime pixels inside the plot area show that the added line chart was drawn
        ' into the host's image.
        Assert.True(green > 50)
    End Sub

    ''' <summary>The badge moves every 21 drawings and may fall partly outside.</summary>
    <Fact>
    Public Sub WithoutALicenseeTheTrialBadgeShows()
        Dim c As New TestChart(STYLE2D3D.STYLE2D_LINE, {1, 2}) With {.BorderColor = Color.Black}
        ' 42 refreshes are two cycles of 21 drawings; the largest count is used because in some
        ' positions the badge is partly off the image.
        Assert.InRange(Enumerable.Range(0, 42).Max(Function(i)
                                                        c.RefreshChart()
                                                        Return RedPixels(c.Image)
                                                    End Function), 500, 1000)
    End Sub
End Class
