' Manages the chart's item selection, mouse interaction, animated GIF export and random sample
' data. The selection lives in m_ItemsSelected as ValueCaption entries keyed by series and item
' index; every change to it can also recolor the item (auto-highlight) and mirror the selection
' into a bound grid. MouseDown records where a drag starts, and MouseMove then either selects a
' rectangle, drags the selected items, rotates or pans the chart, or shows a hover caption,
' keeping the last mouse position in m_MouseLastX/m_MouseLastY between events. CreateAnimatedGIF
' renders each animation step and splices the GIF encodings into one stream, while the SampleData
' overloads fill Series with random values shaped for the current style.
Partial Public Class Super2d3dGraph
  Inherits System.Windows.Forms.UserControl
  Implements System.ICloneable


  'XAxis Date/Time



  Public Sub SelectionReduce()
    ' Refreshes the graph first when there is no value-caption renderer yet.
    If m_vcc Is Nothing Then m_RefreshGraph(True)

    Dim ItemsSelected As New ArrayList
    Dim h As ValueCaption
    Dim serie As Integer
    Dim item As Integer
    Dim bln As Boolean
    ' Bound checks are cleared up front and only re-applied for the items that survive the loop
    ' below.
    m_SelectionAutoHighlightBoundClear()
    For Each h In m_ItemsSelected

      If (h Is Nothing) = False Then

        serie = h.seriesIndex
        item = h.itemIndex
        bln = True

        ' An item survives only when all four neighbours (series ±1, item ±1) are also selected;
        ' anything on an edge fails one of these checks. Once bln is False, every later Else keeps
        ' it False. Example: with a fully selected 3×3 block, only the centre (1,1) is kept.
        If serie > 0 Then
          If SelectionContains(serie - 1, item) = False Then bln = False
        Else : bln = False
        End If
        If bln And serie < UBound(m_arrSeries) Then
          If SelectionContains(serie + 1, item) = False Then bln = False
        Else : bln = False
        End If
        If bln And item > 0 Then
          If SelectionContains(serie, item - 1) = False Then bln = False
        Else : bln = False
        End If
        ' The item upper bound comes from the first series' count for every series.
        If bln And item < m_arrSeries(0).Count - 1 Then
          If SelectionContains(serie, item + 1) = False Then bln = False
        Else : bln = False
        End If

        If bln Then
          ItemsSelected.Add(h)
          If m_SelectionAutoHighlight And m_SelectionAutoHighlightBounded Then
            m_SelectionAutoHighlightBoundCheck(serie, item)
          End If

        ElseIf m_SelectionAutoHighlight Then
          ' Dropped items lose their highlight colour so they no longer look selected.
          Me.ItemColorRemove(serie, item)
        End If

      End If

    Next

    ' Clearing the caption makes the next render rebuild it from the new selection.
    m_caption = Nothing ' So it reexecutes all the rutine again
    m_ItemsSelected = ItemsSelected


    If m_blnAutoRefresh Then SelectionRefresh()
  End Sub

  Public Sub SelectionRefresh()
    Me.AdditionalMarkersManager.QuickRefresh()
  End Sub
  ''' <summary>
  ''' Moves every selected item by the given series and item offsets. Out-of-range indices either
  ''' clamp to the nearest end or, with wrap, jump to the opposite end. Example: with 4 series,
  ''' series 0 moved by -1 becomes 3 with wrap and 0 without. Assumes the renderer already exists
  ''' and does nothing otherwise.
  ''' </summary>
  Private Sub m_SelectionOffset(ByVal serieOffset As Integer, ByVal itemOffset As Integer, ByVal wrap As Boolean)

    If (m_vcc Is Nothing) Then Exit Sub

    Dim ItemsSelected As New ArrayList
    Dim h As ValueCaption
    Dim value As ValueCaption
    Dim serie As Integer
    Dim item As Integer


    For n As Integer = 0 To m_ItemsSelected.Count - 1
      h = m_ItemsSelected.Item(n)
      If Not (h Is Nothing) Then

        serie = h.seriesIndex + serieOffset
        item = h.itemIndex + itemOffset

        If serie < 0 Then
          If wrap Then
            serie = m_arrSeries.Length - 1
          Else : serie = 0
          End If
        End If

        If serie >= m_arrSeries.Length Then
          If wrap Then
            serie = 0
          Else : serie = m_arrSeries.Length - 1
          End If
        End If

        ' Item bounds are checked against the count of the already adjusted series, because series
        ' can differ in length.
        If item < 0 Then
          If wrap Then
            item = m_arrSeries(serie).Count - 1
          Else : item = 0
          End If
        End If
        If item >= m_arrSeries(serie).Count Then
          If wrap Then
            item = 0
          Else : item = m_arrSeries(serie).Count - 1
          End If
        End If

        ' The highlight is removed at the old position before any new position is coloured.
        If m_SelectionAutoHighlight Then
          ItemColorRemove(h.seriesIndex, h.itemIndex)
        End If

        ' A position the renderer cannot resolve is dropped, so the selection can shrink.
        value = m_vcc.GetByItemIndex(serie, item)
        If (value Is Nothing) = False Then
          ItemsSelected.Add(value)
        End If

      End If
    Next


    If m_SelectionAutoHighlight Then

      Dim clr As Color
      Dim value2 As ValueCaption

      m_SelectionAutoHighlightBoundClear()

      For n As Integer = 0 To ItemsSelected.Count - 1
        value2 = ItemsSelected(n)
        clr = ItemColorGet(value2.seriesIndex, value2.itemIndex)
        ' An alpha of 0 means no colour is set for that item, so items that already carry their
        ' own colour keep it.
        If clr.A = 0 Then
          ItemColorSet(value2.seriesIndex, value2.itemIndex, m_SelectionAutoHighlightColor)
          If m_SelectionAutoHighlightBounded Then
            m_SelectionAutoHighlightBoundCheck(value2.seriesIndex, value2.itemIndex)
          End If

        End If
      Next

    End If

    m_caption = Nothing ' So it reexecutes all the rutine again
    m_ItemsSelected = ItemsSelected

  End Sub
  ''' <summary>
  ''' Toggles one item in the selection, matching on series and item index rather than on the object
  ''' itself. With blnOnlyAdd an already selected item is left untouched and nothing is reported as
  ''' changed. Returns True when the selection changed, and records in
  ''' m_blnValueCaptionClickedWasSelected whether the item was selected beforehand.
  ''' </summary>
  Private Function m_SelectionAddValueCaption(ByVal hotSpot As ValueCaption, Optional ByVal blnOnlyAdd As Boolean = False) As Boolean
    Dim blnwasSelected As Boolean = False
    Dim blnshouldRefresh As Boolean = False
    For Each h As ValueCaption In m_ItemsSelected
      If h Is Nothing Then Continue For
      ' Deberque de ser solo el mismo objeto (hotSpot), pero tambien es el mismo si esta en la misma serie/item
      ' Tonces puede ser cualquier objeto que sea render del punto
      If h.seriesIndex = hotSpot.seriesIndex And h.itemIndex = hotSpot.itemIndex Then

        If blnOnlyAdd = False Then
          m_ItemsSelected.Remove(h)
          If m_SelectionAutoHighlight Then
            ItemColorRemove(hotSpot.seriesIndex, hotSpot.itemIndex)
          End If

          blnshouldRefresh = True

          If (m_DataSource Is Nothing) = False Then
            Try
              ' The flag is raised only while the grid cell is changed, and Finally always lowers
              ' it, even when the row or cell index is missing.
              m_blnDataSourceUpdating = True
              ' Any failure to reach the grid cell is swallowed, so the chart selection still
              ' changes even if the grid cannot follow.
              m_DataSourceCell(h).Selected = False
            Catch ex As Exception
            Finally
              m_blnDataSourceUpdating = False
            End Try
          End If
        End If

        blnwasSelected = True

        ' Leaving right away after the Remove keeps the For Each from stepping on through the
        ' changed list.
        Exit For
      End If
    Next
    m_blnValueCaptionClickedWasSelected = blnwasSelected

    If blnwasSelected = False Then
      m_ItemsSelected.Add(hotSpot)
      If m_SelectionAutoHighlight Then
        ItemColorSet(hotSpot.seriesIndex, hotSpot.itemIndex, m_SelectionAutoHighlightColor)
        If m_SelectionAutoHighlightBounded Then
          m_SelectionAutoHighlightBoundCheck(hotSpot.seriesIndex, hotSpot.itemIndex)
        End If
      End If

      blnshouldRefresh = True

      If (m_DataSource Is Nothing) = False Then
        Try
          m_blnDataSourceUpdating = True
          m_DataSourceCell(hotSpot).Selected = True
        Catch ex As Exception
        Finally
          m_blnDataSourceUpdating = False
        End Try
      End If

    End If

    Return blnshouldRefresh

  End Function

  ''' <summary>
  ''' Asks each chart in m_Charts in order for a hit within m_HotSpotHitTestPrecision. The first hit
  ''' wins, and Nothing means no chart had an item under the point.
  ''' </summary>
  Private Function GetMouseHotSpot(ByVal x As Integer, ByVal y As Integer) As ValueCaption

    Dim vc2d3d As Super2d3dGraph
    Dim foundCaption As ValueCaption = Nothing
    For Each vc2d3d In m_Charts
      With vc2d3d
        Dim vcr As ValueCaptionRenderer = .m_vcc
        If (vcr Is Nothing) = False Then
          foundCaption = vcr.HitTest(x, y, m_HotSpotHitTestPrecision)
          If foundCaption Is Nothing = False Then
            Return foundCaption
          End If
        End If
      End With
    Next
    Return Nothing

  End Function
  Private Sub Super2d3dGraph_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
    ' Each press resets the drag flag; MouseMove sets it again once something actually changes.
    m_blnHasDragged = False

    If m_EnableRectangularSelectionOnDrag Then
      Dim hitCaption As ValueCaption = GetMouseHotSpot(e.X, e.Y)

      If hitCaption IsNot Nothing Then
        m_dragStartSerie = hitCaption.seriesIndex
        m_dragStartItemIndex = hitCaption.itemIndex
      Else
        ' A start series of -1 tells MouseMove not to do a rectangular selection for this press.
        m_dragStartSerie = -1
      End If

    End If

  End Sub

  Private Sub Super2D3dGraph_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ' Static guard against re-entry: DoEvents below can deliver another MouseMove while one is
    ' still running.
    Static ChartInMove As Boolean

    Dim blnStore As Boolean
    Dim blnShouldRefresh As Boolean
    If ChartInMove Then Exit Sub

    ChartInMove = True
    Try
      If e.Button = Windows.Forms.MouseButtons.Left Then

        ' Rectangle selection spans from the item under the press to the item under the cursor.
        ' Example: start (series 2, item 5) and cursor (0, 3) select series 0..2 × items 3..5,
        ' which is 9 items. Nothing happens while the cursor is still on the start item.
        If m_EnableRectangularSelectionOnDrag And (m_dragStartSerie >= 0) Then
          Dim valueCaption1 As ValueCaption = GetMouseHotSpot(e.X, e.Y)
          If valueCaption1 IsNot Nothing Then
            If valueCaption1.seriesIndex <> m_dragStartSerie Or valueCaption1.itemIndex <> m_dragStartItemIndex Then
              Dim minS As Integer
              Dim maxS As Integer
              Dim minI As Integer
              Dim maxI As Integer
              Dim z As Integer
              Dim t As Integer

              If valueCaption1.seriesIndex < m_dragStartSerie Then
                minS = valueCaption1.seriesIndex
                maxS = m_dragStartSerie
              Else
                maxS = valueCaption1.seriesIndex
                minS = m_dragStartSerie
              End If

              If valueCaption1.itemIndex < m_dragStartItemIndex Then
                minI = valueCaption1.itemIndex
                maxI = m_dragStartItemIndex
              Else
                maxI = valueCaption1.itemIndex
                minI = m_dragStartItemIndex
              End If

              ' The selection is rebuilt from scratch on each move, so shrinking the rectangle
              ' deselects items again.
              m_SelectionClear()
              For z = minS To maxS
                For t = minI To maxI
                  m_SelectionAddItem(z, t)
                Next
              Next

              blnShouldRefresh = True
            End If
          End If

        Else

          ' Ctrl+drag converts the pixel movement into data units by scaling with the chart's
          ' ranges over its size. Example: width 400, X range 100 and an 8 px move right give
          ' items = -8, serie = -2, and an X shift of +2 passed on below.
          If m_ItemsSelected.Count > 0 And m_EnableDragItemsWithControl And (Control.ModifierKeys And Keys.Control) <> 0 Then
            Dim items As Integer = m_MouseLastX - e.X
            Dim seriesDelta As Double = m_MouseLastY - e.Y
            Dim serie As Double
            Dim item As Double
            serie = items * m_dblSeriesRangeX / m_rectChart.Width
            item = seriesDelta * m_dblSeriesRangeY / m_rectChart.Height

            ' SelectionDragStart fires only on the first move of a drag, guarded by
            ' m_blnItemsSelectedDragged.
            If m_blnItemsSelectedDragged = False Then
              m_blnItemsSelectedDragged = True
              RaiseEvent SelectionDragStart(_g)
            End If


            ' The MinValue/MaxValue pairs leave the moved values unbounded on both axes.
            m_ItemsSelected_Add(-serie, item,
              Double.MinValue, Double.MaxValue,
              Double.MinValue, Double.MaxValue)

            blnStore = True
          Else

            m_caption = Nothing ' So it reexecutes all the rutine again
            If m_XAxisRotationEnabled Then
              ' One pixel of horizontal movement rotates by one degree, converted to radians.
              m_XYZ_YAngle -= (m_MouseLastX - e.X) * Math.PI / 180
              blnStore = True
            End If
            If m_YAxisRotationEnabled Then
              m_XYZ_XAngle -= (m_MouseLastY - e.Y) * Math.PI / 180
              blnStore = True
            End If

            ' Panning applies only to styles ordered before the 2D pie, and only along the axes
            ' allowed by m_ZoomMode. Other styles just trigger a redraw.
            If m_ZoomEnabled And (m_lngStyle < STYLE2D3D.STYLE2D_PIE) Then
              If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.XAXIS_ONLY Then
                m_ZoomTargetOffsetX -= (m_MouseLastX - e.X)
              End If
              If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.YAXIS_ONLY Then
                m_ZoomTargetOffsetY += (m_MouseLastY - e.Y)
              End If
            Else
              blnStore = True
            End If

          End If

        End If

      ElseIf m_blnHotSpots And m_ZoomOldChanges = False Then

        Dim graph As Super2d3dGraph
        Dim vcc As ValueCaptionRenderer

        For Each graph In m_Charts
          With graph
            vcc = graph.m_vcc
            If vcc IsNot Nothing Then
              Dim hitCaption As ValueCaption
              hitCaption = vcc.HitTest(e.X, e.Y, m_HotSpotHitTestPrecision)
              If hitCaption IsNot Nothing Then

                ' Holding Shift while hovering adds items to the selection without ever removing
                ' them.
                If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                  m_SelectionAddValueCaption(hitCaption, True)
                End If

                If Me.m_blnIsDotty Then
                  graph.m_caption = hitCaption

                ElseIf (m_lngStyle = STYLE2D3D.STYLE2D_BAR) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_ACUM) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_PICTURES) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR) Or
                    (m_lngStyle = STYLE2D3D.STYLE2D_TORNADO) Then

                  graph.m_caption = hitCaption
                  graph.m_caption.X_HotSpot = e.X
                  graph.m_caption.Y_HotSpot = e.Y

                ElseIf (m_lngStyle <> STYLE2D3D.STYLE2D_PIE) And
                      (m_lngStyle <> STYLE2D3D.STYLE3D_PIE) And
                      (m_lngStyle <> STYLE2D3D.STYLE2D_DOUGHNUT) And
                      (m_lngStyle <> STYLE2D3D.STYLE3D_DOUGHNUT) And
                      (m_lngStyle < STYLE2D3D.STYLE2D_XY_DATETIME) And
                      (m_lngStyle <> STYLE2D3D.STYLE2D_XY_DATETIME) And
                      (m_lngStyle <> STYLE2D3D.STYLE2D_XY_LINE_DATETIME) And
                      (m_lngStyle <> STYLE2D3D.STYLE2D_XY) Then

                  ' These styles get a fresh caption object placed at the mouse, so the renderer's
                  ' own caption is not modified.
                  graph.m_caption = New ValueCaption(hitCaption.seriesIndex, hitCaption.itemIndex, e.X, e.Y, hitCaption.ValueNumeric)

                Else

                  graph.m_caption = hitCaption
                  graph.m_caption.X_HotSpot = e.X
                  graph.m_caption.Y_HotSpot = e.Y

                End If

                Select Case XAxisScaleMode
                  Case SCALEMODE.SCALEMODE_FIXED_DATETIME
                    ' Maps the caption's X pixel linearly onto the fixed date range. Example:
                    ' chart left 50, width 500, a 10-day range and X = 300 give 250/500 of the
                    ' range, so the minimum date plus 5 days.
                    Dim ttime As Long = m_XAxisScaleMinimumDateTime.Ticks
                    Dim ttimeRange As Long = m_XAxisScaleMaximumDateTime.Ticks - ttime
                    Dim realDateTicks As Double
                    Dim dat As DateTime
                    Dim dateStr As String
                    realDateTicks = ttime + (graph.m_caption.X - m_rectChart.Left) * ttimeRange / m_rectChart.Width
                    dat = New DateTime(realDateTicks)
                    dateStr = dat.ToString(m_HotSpotDateTimeFormat)

                    graph.m_caption.Caption = dateStr & ": " & graph.m_caption.ValueNumeric.ToString(m_HotSpotNumericFormat)

                End Select

                RaiseEvent ValueMouseOver(_g, hitCaption.seriesIndex, hitCaption.itemIndex)

                blnShouldRefresh = True

              ElseIf m_caption IsNot Nothing Then

                graph.m_caption = Nothing

                blnShouldRefresh = True

              End If
            End If
          End With
        Next

      End If

      ' The last position is stored on every event so the next move computes its delta from here.
      m_MouseLastY = e.Y
      m_MouseLastX = e.X
      ' Selection or caption changes only need the quick marker refresh; rotation and item drags
      ' need a full redraw.
      If blnShouldRefresh Then
        m_blnHasDragged = True
        System.Windows.Forms.Application.DoEvents()
        SelectionRefresh()
      ElseIf blnStore Then
        m_blnHasDragged = True
        System.Windows.Forms.Application.DoEvents()
        m_RefreshGraph(True)
      End If
    Catch ex As Exception

    End Try
    ' Reset outside the Try so that a swallowed exception cannot leave the guard stuck on.
    ChartInMove = False
  End Sub

  ''' <summary>
  ''' Only the target zoom factor changes here, by one fixed step per wheel notch in either
  ''' direction; no redraw is requested and no limit is applied.
  ''' </summary>
  Private Sub Super2d3dGraph_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

    If e.Delta < 0 Then
      m_ZoomTargetFactor -= m_ZoomInterval
    Else
      m_ZoomTargetFactor += m_ZoomInterval
    End If

  End Sub

  Private Sub Super2DGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    m_RefreshGraph(True)

  End Sub
  ''' <summary>
  ''' Renders intFrames + 1 animation steps and joins their GIF encodings into one animated image.
  ''' Example: intFrames = 4 renders at 0, 25, 50, 75 and 100 percent. The header (and the optional
  ''' looping block) come only from the first frame; each frame then adds its own control block,
  ''' descriptor, colour table and image data.
  ''' </summary>
  Function CreateAnimatedGIF(ByVal intFrames As Integer, ByVal intSpeed As Integer,
                            ByVal blnLoop As Boolean, ByVal style As STYLEANIMATION) As System.Drawing.Image

    Dim bw As IO.BinaryWriter, blnShowValues As Boolean
    Dim bit() As Byte, FirstGifBit() As Byte, NextGifBit() As Byte

    Dim i As Integer

    Dim mst As New IO.MemoryStream
    Dim mstGif As New IO.MemoryStream

    ' Setting the NETSCAPE2.0 application extension (looping)
    ReDim FirstGifBit(19)
    FirstGifBit(0) = 33
    FirstGifBit(1) = 255
    FirstGifBit(2) = 11
    FirstGifBit(3) = 78
    FirstGifBit(4) = 69
    FirstGifBit(5) = 84

    FirstGifBit(6) = 83
    FirstGifBit(7) = 67
    FirstGifBit(8) = 65
    FirstGifBit(9) = 80
    FirstGifBit(10) = 69
    FirstGifBit(11) = 50
    FirstGifBit(12) = 46
    FirstGifBit(13) = 48
    FirstGifBit(14) = 3
    FirstGifBit(15) = 1
    FirstGifBit(16) = 0
    FirstGifBit(17) = 0
    FirstGifBit(18) = 0

    ' Setting the graphic control extension of each frame
    ReDim NextGifBit(8)
    NextGifBit(0) = 33
    NextGifBit(1) = 249
    NextGifBit(2) = 4
    NextGifBit(3) = 9
    ' The delay is split into its low and high bytes. Example: intSpeed 300 gives 44 and 1.
    NextGifBit(4) = intSpeed And 255
    NextGifBit(5) = (intSpeed And 65280) >> 8
    NextGifBit(6) = 255
    NextGifBit(7) = 0

    bw = New IO.BinaryWriter(mst)

    blnShowValues = m_blnShowValues

    Dim dblPercent As Double = 0

    ' When values were shown, they are hidden on every frame except the last, so the flag ends at
    ' its original value.
    For i = 0 To intFrames
      If blnShowValues Then
        If i = intFrames Then
          m_blnShowValues = True
        Else
          m_blnShowValues = False
        End If

      End If

      m_AnimateOne(dblPercent, dblPercent, style, 1)
      dblPercent += 100 / intFrames

      ' CalculateUsing OctreeQuantizer
      Dim quantizer As New ImageQuantization.OctreeQuantizer(255, 8)

      ' Assigning an Image to the Quantizer
      Dim bmp As System.Drawing.Image = quantizer.Quantize(Me.Image)

      ' Saving into Memory Stream
      bmp.Save(mstGif, System.Drawing.Imaging.ImageFormat.Gif)
      bmp.Dispose()

      ' Load bits into a Byte Arrays
      bit = mstGif.ToArray()

      ' At the beggining will be writed the header and the other configure params
      If i = 0 Then
        ' The header is written only once, taken from the first frame's encoding.
        bit(10) = bit(10) - 128
        bw.Write(bit, 0, 13)
        If blnLoop = True Then
          bw.Write(FirstGifBit, 0, 19)
        End If
      End If

      ' Write the Previous Transparent Bit. If not the NetScape 2.0 won't work
      bw.Write(NextGifBit, 0, 8)

      ' The image descriptor follows the encoder's own control block (at 789) or, with none (Mono), the
      ' color map (at 781); a color table of the frame's own after it is skipped.
      Dim d As Integer = If(bit(781) = 44, 781, 789)
      ' s is where the image data starts, past any colour table that frame's descriptor announces.
      ' Example: a flag byte of 135 has the top bit set and 135 And 7 = 7, so the table is 3 << 8
      ' = 768 bytes and s = d + 778.
      Dim s As Integer = d + 10 + If(bit(d + 9) >= 128, 3 << ((bit(d + 9) And 7) + 1), 0)
      ' The rewritten flag announces a 768-byte table, matching the block copied from the global
      ' colour map just below.
      bit(d + 9) = 135
      bw.Write(bit, d, 10)


      ' Write the Local Color Map
      bw.Write(bit, 13, 768)

      ' Form Spacing BetweenThe Images
      bw.Write(bit, s, bit.Length - s - 1)

      If i = intFrames Then
        bw.Write(CByte(59)) ' the trailer byte alone: a String would be written with a length prefix
      End If

      ' The scratch stream is emptied so the next frame's encoding starts at offset 0.
      mstGif.SetLength(0)

    Next

    mst.Position = 0
    CreateAnimatedGIF = System.Drawing.Image.FromStream(mst)

    ' The image reads from mst for as long as it lives, so the stream stays open.
    bw.Flush()

  End Function

  ''' <summary>
  ''' Surface height for the sample mesh: x·e^(−x²−z²). Example: y(0,0) = 0 and y(1,0) = e^−1 ≈
  ''' 0.368, while negative x gives negative heights.
  ''' </summary>
  Private Function y(ByVal x As Double, ByVal z As Double) As Double
    ' Traditional surf functions surf(x,z)
    y = (x * Math.Exp(-(x ^ 2) - (z ^ 2)))
  End Function
  Public Sub SampleData()
    Randomize()
    ' Produces 1 to 3 series of 5 values each between 0 and 200.
    SampleData(Int(Rnd() * 3) + 1, 5, 0, 200)
  End Sub
  ''' <summary>
  ''' Fills the chart with random data shaped for the current style. The listed styles force the
  ''' minimum to 0. The two XYZ styles build a surface instead and ignore the count, length and
  ''' range arguments.
  ''' </summary>
  Public Sub SampleData(ByVal seriesCount As Integer, ByVal serieLength As Integer, ByVal dblMinValue As Double, ByVal dblMaxValue As Double)
    Randomize()
    If (m_lngStyle = STYLE2D3D.STYLE2D_PICTURES) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_TORNADO) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_ACUM_FIXED) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA) Or
        (m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA) Or
        (m_lngStyle = STYLE2D3D.STYLE3D_STACKED_COLUMN) Or
        (m_lngStyle = STYLE2D3D.STYLE3D_STACKED_BAR) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_HIGHLOW) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_HIGHLOWCLOSE) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_CANDLESTICK) Or
        (m_lngStyle = STYLE2D3D.STYLE2D_RADAR) Or
        (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_AREA) Or
        (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA) Or
        m_lngStyle = STYLE2D3D.STYLE2D_SPLINE_AREA Then
      dblMinValue = 0
    End If

    Select Case m_lngStyle

      Case STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE
        m_blnDataTable = False
        m_blnLegend = False
        m_YAxisNumericFormat = "0.00"
        m_XAxisNumericFormat = "0.00"
        m_ZAxisNumericFormat = "0.00"
        m_SurfaceBrushStyle = New SolidBrush(Color.LightGreen)


        Dim sf3d As New SeriesFactory
        ' Samples y over x and z from -2 to 2 in steps of 0.2.
        sf3d.AddPoints(-2, 2, 0.2, -2, 2, 0.2, AddressOf y)
        sf3d.ApplyTo(Me)


        SetAllSeriesLineStyle(m_penBlack)

        WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
        WallsBackColorPrincipal = System.Drawing.Color.White

      Case STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
        m_blnDataTable = False
        m_blnLegend = False
        m_YAxisNumericFormat = "0"
        m_XAxisNumericFormat = "0"
        m_ZAxisNumericFormat = "0"
        m_SurfaceBrushStyle = New SolidBrush(Color.LightGreen)
        m_SurfaceBrushMinBrightness = 30

        Dim sf3d As New SeriesFactory
        Dim i As Integer
        Dim varc As Integer
        Dim val As Integer


        ' Builds a 21 × 21 grid (0 to 100 in steps of 5), shaped as a cone: 30 minus the distance
        ' from (50, 50), plus up to 5 of noise. Example: the centre gets 30 to 35, and corner (0,
        ' 0), about 70.7 away, goes negative and is clamped to 0. val is an Integer, so each
        ' height is rounded.
        For i = 0 To 100 Step 5
          For varc = 0 To 100 Step 5
            val = 30 - System.Math.Sqrt((i - 50) * (i - 50) + (varc - 50) * (varc - 50)) + Rnd() * 5
            If val < 0 Then val = 0
            sf3d.AddPoint(i, val, varc)
          Next
        Next

        ' The mesh is generated before ApplyTo so the chart receives the finished surface.
        sf3d.GenerateMesh()
        sf3d.ApplyTo(Me)
        SetAllSeriesLineStyle(m_penBlack)


        WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
        WallsBackColorPrincipal = System.Drawing.Color.White

      Case Else


        Dim i As Integer, j As Integer
        Dim ss As Double = dblMaxValue - dblMinValue
        Dim lngChartDimension As Integer
        Dim items(seriesCount - 1) As ArrayList

        ' Values per item are looked up in the chartDimensions table at the position of the
        ' current style within values.
        lngChartDimension = chartDimensions(Array.IndexOf(values, CType(m_lngStyle, STYLE2D3D)))

        For i = 0 To seriesCount - 1
          items(i) = New ArrayList

          For j = 1 To serieLength
            If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
              ' Date styles get dates spread from now to 100 days later, each paired with one
              ' value.
              items(i).Add(New Object() {Date.Now.AddDays(Rnd() * 100), Rnd() * ss + dblMinValue})

              ' XY Spline deviation uses 3 Values: XValue, Yvalue and the deviation in this point
            ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
              items(i).Add(New Double() {Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue, Rnd() * 10 + 5})
            Else

              ' A dimension outside 1 to 4 adds nothing, so the series stay empty.
              Select Case lngChartDimension
                Case 1 ' Column series here
                  items(i).Add(Rnd() * ss + dblMinValue)
                Case 2
                  items(i).Add(New Double() {Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue})
                Case 3
                  items(i).Add(New Double() {Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue})
                Case 4 ' OHCL series
                  items(i).Add(New Double() {Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue, Rnd() * ss + dblMinValue})
              End Select
            End If
          Next

        Next
        Series = items
    End Select

  End Sub

  ''' <summary>
  ''' Like the numeric overload, but every item is a date spread uniformly between the two dates,
  ''' paired with a random value in the given range, whatever the current style.
  ''' </summary>
  Public Sub SampleData(ByVal seriesCount As Integer, ByVal serieLength As Integer, ByVal datMinDate As Date, ByVal datMaxDate As Date, ByVal dblMinValue As Double, ByVal dblMaxValue As Double)
    Randomize()

    Dim i As Integer, j As Integer
    Dim ss As Double = dblMaxValue - dblMinValue
    Dim sd As Double = datMaxDate.Ticks - datMinDate.Ticks
    Dim items(seriesCount - 1) As ArrayList

    For i = 0 To seriesCount - 1
      items(i) = New ArrayList

      For j = 1 To serieLength
        items(i).Add(New Object() {New Date(datMinDate.Ticks + Rnd() * sd), Rnd() * ss + dblMinValue})
      Next

    Next
    Series = items

  End Sub
  Public Sub SampleChart()

    SampleChart(-1)
  End Sub
End Class
