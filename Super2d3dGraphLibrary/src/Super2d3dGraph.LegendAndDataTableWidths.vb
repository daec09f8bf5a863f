' Lays out and sizes the legend and measures column widths for the data table of the graph
' control. m_DrawLegendGetCaptions flattens the captions and fill brushes of every chart in
' m_Charts into m_arrLegendCaptions and m_arrLegendColors. The vertical and horizontal drawing
' routines then read those arrays as they stand, so the arrays must be filled first;
' m_intLegendMaxHeight refills them as a side effect. Surface styles bypass the arrays and draw
' m_LegendColorChartSteps colour bands that split the Y range. The width helpers measure text with
' the shared _g graphics and take the maximum over all composed charts, or over this control
' itself when m_Charts has at most one entry.
#Region "Libraries"

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms


#End Region

'''<summary>
''' Control for create 2d and 3d graphs
''' </summary>
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable
#Region "Constants: Media sizes"

#End Region

#Region "Fields"

#End Region

#Region "Properties"

#End Region

#Region "Draw Legend"
    ''' <summary>
    ''' Rebuilds both legend arrays from scratch by appending, chart after chart, one caption and
    ''' one brush slot per legend entry, so their indices stay aligned.
    ''' </summary>
    Private Sub m_DrawLegendGetCaptions()
        ' Fill legend arrays

        Dim intNumSeries As Integer
        Dim i, intCaptionCounter As Integer
        ' The counter holds the index of the last slot written, so -1 means nothing has been
        ' appended yet.
        intCaptionCounter = -1
        ' Resets each array to a single empty slot; if no chart contributes, the drawing loops
        ' still see one entry with a Nothing caption and no brush.
        ReDim m_arrLegendCaptions(0)
        ReDim m_arrLegendColors(0)

        ' m_Charts is indexed from 1 to Count here.
        For lngChartIndex As Integer = 1 To m_Charts.Count
            If m_Charts(lngChartIndex).ShowLegend Then

                ' Pie charts with an items legend list one entry per item, not one per series.
                If m_Charts(lngChartIndex).ShowItemsLegend And m_Charts(lngChartIndex).IsPie Then

                    ' intNumSeries is an upper index, not a count: the smaller of the last caption
                    ' index and the last item index of the first series.
                    intNumSeries = Math.Min(UBound(m_Charts(lngChartIndex).ItemsLegend, 1), m_Charts(lngChartIndex).series(0).count - 1)
                    ' Grows both arrays so the new last index is counter + n + 1; e.g. counter -1
                    ' and n = 2 gives slots 0..2, then a second chart with n = 1 at counter 2
                    ' grows them to slots 3..4.
                    ReDim Preserve m_arrLegendCaptions(intCaptionCounter + intNumSeries + 1)
                    ReDim Preserve m_arrLegendColors(intCaptionCounter + intNumSeries + 1)
                    For i = 0 To intNumSeries
                        intCaptionCounter = intCaptionCounter + 1
                        m_arrLegendCaptions(intCaptionCounter) = m_Charts(lngChartIndex).ItemsLegend(i)
                        If i <= UBound(m_Charts(lngChartIndex).seriescolor, 1) Then
                            m_arrLegendColors(intCaptionCounter) = m_Charts(lngChartIndex).SeriesFillStyle(i)
                        End If
                    Next
                ElseIf Not (m_Charts(lngChartIndex).Series Is Nothing) And Not (m_Charts(lngChartIndex).SeriesLegend Is Nothing) Then

                    ' Same upper-index rule as above, bounded by the series array length so a
                    ' caption without a series is dropped.
                    intNumSeries = Math.Min(UBound(m_Charts(lngChartIndex).SeriesLegend, 1), m_Charts(lngChartIndex).Series.length - 1)
                    ReDim Preserve m_arrLegendCaptions(intCaptionCounter + intNumSeries + 1)
                    ReDim Preserve m_arrLegendColors(intCaptionCounter + intNumSeries + 1)

                    For i = 0 To intNumSeries
                        intCaptionCounter = intCaptionCounter + 1
                        m_arrLegendCaptions(intCaptionCounter) = m_Charts(lngChartIndex).SeriesLegend(i)
                        ' A pie has one brush per item, so a series beyond them keeps no brush.
                        If i <= UBound(m_Charts(lngChartIndex).SeriesFillStyle, 1) Then m_arrLegendColors(intCaptionCounter) = m_Charts(lngChartIndex).SeriesFillStyle(i)
                    Next
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns the pixel height the vertical legend needs: 30 for the caption plus 1.2 legend
    ''' heights per row, e.g. caption present, height 10 and 5 rows gives 30 + 60 = 90.
    ''' </summary>
    Private Function m_intLegendMaxHeight() As Integer

        Dim NumSeries, intHeight As Integer
        intHeight = 0
        If m_strLegendCaption <> "" Then
            intHeight += 30
        End If

        ' Surface legends show one row per colour band rather than one per caption.
        If m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE Or _
           m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE Then
            NumSeries = Me.m_LegendColorChartSteps
        Else
            ' Refills the caption arrays so the row count reflects the current charts.
            m_DrawLegendGetCaptions()
            NumSeries = m_arrLegendCaptions.Length
        End If

        ' The 1.2 factor matches the drawing step of one box height plus a fifth of it between
        ' rows.
        Return CInt(intHeight + m_intLegendHeight * 1.2 * NumSeries)
    End Function

    ''' <summary>
    ''' Draws the legend as a column inside r: an optional caption box, then one coloured box and
    ''' text per row, each row advancing by 1.2 box heights.
    ''' </summary>
    Private Sub m_DrawLegendVertical(ByVal r As Rectangle)
        'Series values must be set into m_arrLegendCaptions array

        If m_lngNumX = 0 Then Exit Sub

        Dim rLegend As Rectangle
        Dim rLegendText As RectangleF
        Dim i, intElementsAreaTop, intNumSeries As Integer
        Dim fmt As New StringFormat
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        fmt.FormatFlags = StringFormatFlags.NoWrap
        Dim fntSeriesCaptions As New Font(m_LegendFont, FontStyle.Bold)
        '----- legend caption and item boxes -----
        Dim sz As SizeF = _g.MeasureString(m_strLegendCaption, fntSeriesCaptions)
        sz.Width += 10 : sz.Height += 6
        ' The caption text area is inset 10 pixels on each side and 5 from the top.
        rLegendText = New RectangleF(r.Left + 10, r.Top + 5, r.Width - 20, r.Height)
        If m_strLegendCaption <> "" Then
            ' The caption box is the measured text padded by 10 by 6 and centred horizontally in
            ' the inset area.
            Dim rbf As New RoundedRectangle(_g, New RectangleF(rLegendText.Left + rLegendText.Width / 2 - sz.Width / 2, rLegendText.Top - 3, sz.Width, sz.Height), 0.5)
            rbf.Render(Color.Black, m_LegendBackColor)
            _g.DrawString(m_strLegendCaption, fntSeriesCaptions, New SolidBrush(m_LegendColor), rbf.RECT, fmt)
            ' The rows start 30 pixels below the top, the same allowance m_intLegendMaxHeight
            ' reserves for the caption.
            intElementsAreaTop = r.Top + 30
        Else
            intElementsAreaTop = r.Top
        End If
        ' Row text is aligned to the top left, unlike the centred caption.
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Near
        ' Any exception while drawing rows is swallowed, so the legend may be partly drawn, but
        ' the bold font below is still disposed.
        Try
            If Me.m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE Or _
               Me.m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE Then
                Dim Color1, Color2 As Color
                Dim SingleColor1, SingleColor2 As HsbColorUtil
                Dim intNumberOfDecimals As Integer
                GetBoundColorsForSurface(Color1, Color2, SingleColor1, SingleColor2, intNumberOfDecimals)
                ' Bands run from the highest Y value down; e.g. min 0, max 100 and 4 steps give
                ' 100..75, 75..50, 50..25 and 25..0.
                For i = 0 To Me.m_LegendColorChartSteps - 1

                    rLegend = New Rectangle(r.Left + 5, intElementsAreaTop, Me.m_intLegendHeight, Me.m_intLegendHeight)
                    ' YValue1 is the upper bound of band i and YValue2 its lower bound.
                    Dim YValue1 As Double = Me.m_dblSeriesMaxY - Me.m_dblSeriesRangeY * i / Me.m_LegendColorChartSteps
                    Dim YValue2 As Double = Me.m_dblSeriesMaxY - Me.m_dblSeriesRangeY * (i + 1) / Me.m_LegendColorChartSteps
                    ' The band colour is taken at the band midpoint scaled to 0..1; for the first
                    ' band above that is 87.5 / 100 = 0.875.
                    Dim YValue01 As Double = ((YValue2 + YValue1) * 0.5 - Me.m_dblSeriesMinY) / Me.m_dblSeriesRangeY
                    Dim newColor As Color = GetColorForSurfaceValue01(YValue01, Color1, Color2, SingleColor2, SingleColor1)
                    Using brBand As New SolidBrush(newColor), brText As New SolidBrush(Me.m_LegendColor)
                        _g.FillRectangle(brBand, rLegend)
                        _g.DrawRectangle(m_penBlack, rLegend)
                        rLegendText = New RectangleF(CSng(r.Left + m_intLegendHeight + 10), CSng(intElementsAreaTop), CSng(r.Width), m_intLegendHeight + 10)
                        _g.DrawString(YValue2.ToString(Me.m_YAxisNumericFormat) & "..." & YValue1.ToString(Me.m_YAxisNumericFormat), Me.m_LegendFont, brText, rLegendText, fmt)
                    End Using
                    ' Advances by the box height plus a fifth of it, e.g. 10 + 2 = 12 pixels.
                    intElementsAreaTop = CInt(intElementsAreaTop + m_intLegendHeight + m_intLegendHeight / 5)
                Next
            ElseIf m_lngStyle = STYLE2D3D.STYLE2D_STACKED_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_ACUM_BAR Or _
            m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_STACKED_AREA Or _
            m_lngStyle = STYLE2D3D.STYLE3D_STACKED_BAR Or _
            m_lngStyle = STYLE2D3D.STYLE3D_STACKED_COLUMN Then

                'Reverse legend colors and captions
                For i = UBound(m_arrLegendCaptions, 1) To 0 Step -1
                    'label 
                    rLegend = New Rectangle(r.Left + 5, intElementsAreaTop, Me.m_intLegendHeight, Me.m_intLegendHeight)
                    ' Captions are walked from the last index down, so the series appended last
                    ' appears at the top; entries without a brush get only an outline.
                    If m_arrLegendColors(i) IsNot Nothing Then _g.FillRectangle(m_arrLegendColors(i), rLegend) 'Fill Rectangle.
                    _g.DrawRectangle(m_penBlack, rLegend)
                    rLegendText = New RectangleF(CSng(r.Left + m_intLegendHeight + 10), CSng(intElementsAreaTop), CSng(r.Width), m_intLegendHeight + 10)
                    _g.DrawString(m_arrLegendCaptions(i), m_LegendFont, New SolidBrush(m_LegendColor), rLegendText, fmt)
                    intElementsAreaTop = CInt(intElementsAreaTop + m_intLegendHeight + m_intLegendHeight / 5)

                Next i
            Else
                ' For all other styles rows follow the order in which m_DrawLegendGetCaptions
                ' appended them.
                For i = 0 To UBound(m_arrLegendCaptions, 1)
                    'label 
                    rLegend = New Rectangle(r.Left + 5, intElementsAreaTop, Me.m_intLegendHeight, Me.m_intLegendHeight)
                    If m_arrLegendColors(i) IsNot Nothing Then _g.FillRectangle(m_arrLegendColors(i), rLegend) 'Fill Rectangle.
                    _g.DrawRectangle(m_penBlack, rLegend)
                    rLegendText = New RectangleF(CSng(r.Left + m_intLegendHeight + 10), CSng(intElementsAreaTop), CSng(r.Width), m_intLegendHeight + 10)
                    _g.DrawString(m_arrLegendCaptions(i), m_LegendFont, New SolidBrush(m_LegendColor), rLegendText, fmt)
                    intElementsAreaTop = CInt(intElementsAreaTop + m_intLegendHeight + m_intLegendHeight / 5)

                Next i
            End If
        Catch ex As Exception

        End Try
        ' Disposed outside the Try so it is released whatever happens while drawing rows.
        fntSeriesCaptions.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the legend as one row centred horizontally in r, giving each item a slot of box height
    ''' + 20 + widest caption width.
    ''' </summary>
    Private Sub m_DrawLegendHorizontal(ByVal r As Rectangle)
        'Series and Legend captions values must be set into  m_arrLegendCaptions array 
        Dim TotalLegendAreaWidth As Integer
        Dim fntSeriesCaptions As Font
        Dim i, intLegendActualX, intLegendCaptionsWidth, intLegendColorBoxWidth, intNumSeries As Integer

        ' Every item slot uses the widest caption, so the slots line up evenly.
        intLegendCaptionsWidth = m_intLegendMaxWidth()

        fntSeriesCaptions = New Font(Me.m_LegendFont, FontStyle.Bold)

        ' The bold font is created before this check, so it is disposed on the early exit too.
        If m_lngNumX = 0 Then fntSeriesCaptions.Dispose() : Exit Sub

        If m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE Or _
           m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE Then
            ' Total width sets where the row starts; e.g. 3 items, caption width 50 and box height
            ' 10 give 3 × 80 = 240.
            TotalLegendAreaWidth = Me.m_LegendColorChartSteps * (intLegendCaptionsWidth + 20 + m_intLegendHeight)
        Else
            TotalLegendAreaWidth = m_arrLegendCaptions.Length * (intLegendCaptionsWidth + 20 + m_intLegendHeight)
        End If
        Dim pen1 As Pen
        Dim rLegend As Rectangle
        Dim rLegendText As RectangleF
        Dim sz As SizeF
        ' The caption box adds its padded width plus a 20-pixel gap; sz is only measured and used
        ' when the caption is not empty.
        If m_strLegendCaption <> "" Then
            sz = _g.MeasureString(m_strLegendCaption, fntSeriesCaptions)
            sz.Width += 10 : sz.Height += 6
            TotalLegendAreaWidth = CInt(TotalLegendAreaWidth + (sz.Width + 20))
        End If
        Dim fTmp As New StringFormat
        fTmp.Alignment = StringAlignment.Center
        fTmp.LineAlignment = StringAlignment.Center
        ' Centres the whole row: with r from 0 to 500 and a total of 320 the row starts at x = 90.
        rLegendText = New RectangleF(r.Left + r.Width / 2 - TotalLegendAreaWidth / 2, r.Top, TotalLegendAreaWidth, r.Height)

        If m_strLegendCaption <> "" Then
            Dim rbf As New RoundedRectangle(_g, New RectangleF(rLegendText.Left, rLegendText.Top + rLegendText.Height / 2 - sz.Height / 2, sz.Width, sz.Height), 0.5)
            rbf.Render(Color.Black, m_LegendBackColor)
            _g.DrawString(m_strLegendCaption, fntSeriesCaptions, New SolidBrush(m_LegendColor), New RectangleF(rLegendText.Left, rLegendText.Top + rLegendText.Height / 2 - sz.Height / 2, sz.Width, sz.Height), fTmp)
            ' Items begin 20 pixels to the right of the caption box.
            intLegendActualX = CInt(rLegendText.Left + sz.Width + 20)
        Else
            intLegendActualX = CInt(rLegendText.Left)
        End If
        fTmp.Alignment = StringAlignment.Near
        fTmp.LineAlignment = StringAlignment.Center
        ' NoClip lets caption text spill past its slot instead of being cut off.
        fTmp.FormatFlags = StringFormatFlags.NoClip
        pen1 = Me.m_penBlack
        Try
            If Me.m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE Or _
               Me.m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE Then
                Dim color1, color2 As Color
                Dim SingleColor1, SingleColor2 As HsbColorUtil
                Dim intNumberOfDecimals As Integer
                GetBoundColorsForSurface(color1, color2, SingleColor1, SingleColor2, intNumberOfDecimals)
                For i = 0 To Me.m_LegendColorChartSteps - 1
                    ' Each box is centred vertically in r.
                    rLegend = New Rectangle(intLegendActualX, CInt(rLegendText.Top + rLegendText.Height / 2 - m_intLegendHeight / 2), Me.m_intLegendHeight, Me.m_intLegendHeight)
                    Dim YValue1 As Double = Me.m_dblSeriesMaxY - Me.m_dblSeriesRangeY * i / Me.m_LegendColorChartSteps
                    Dim YValue2 As Double = Me.m_dblSeriesMaxY - Me.m_dblSeriesRangeY * (i + 1) / Me.m_LegendColorChartSteps
                    Dim YValue01 As Double = ((YValue2 + YValue1) * 0.5 - Me.m_dblSeriesMinY) / Me.m_dblSeriesRangeY
                    Dim newColor As Color = GetColorForSurfaceValue01(YValue01, color1, color2, SingleColor2, SingleColor1)
                    Using brBand As New SolidBrush(newColor), brText As New SolidBrush(Me.m_LegendColor)
                        _g.FillRectangle(brBand, rLegend)
                        _g.DrawRectangle(pen1, rLegend)
                        ' Only the left and width of the text rectangle change per item; its top
                        ' and height stay those of the centred row area.
                        rLegendText = New RectangleF(CSng(intLegendActualX + m_intLegendHeight + 5), rLegendText.Top, CSng(intLegendCaptionsWidth), rLegendText.Height)
                        _g.DrawString(YValue2.ToString(Me.m_YAxisNumericFormat) & "..." & YValue1.ToString(Me.m_YAxisNumericFormat), Me.m_LegendFont, brText, rLegendText, fTmp)
                    End Using
                    ' Moves to the next slot by the same stride used to compute the total width.
                    intLegendActualX = CInt(intLegendActualX + (intLegendCaptionsWidth + 20 + m_intLegendHeight))
                Next
            Else

                For i = 0 To UBound(m_arrLegendCaptions, 1)
                    'label 
                    rLegend = New Rectangle(intLegendActualX, CInt(rLegendText.Top + rLegendText.Height / 2 - m_intLegendHeight / 2), Me.m_intLegendHeight, Me.m_intLegendHeight)
                    If m_arrLegendColors(i) IsNot Nothing Then _g.FillRectangle(m_arrLegendColors(i), rLegend) 'Fill Rectangle.
                    _g.DrawRectangle(pen1, rLegend)
                    rLegendText = New RectangleF(CSng(intLegendActualX + m_intLegendHeight + 5), rLegendText.Top, CSng(intLegendCaptionsWidth), rLegendText.Height)
                    _g.DrawString(m_arrLegendCaptions(i), m_LegendFont, New SolidBrush(Me.m_LegendColor), rLegendText, fTmp)
                    intLegendActualX = CInt(intLegendActualX + (intLegendCaptionsWidth + 20 + m_intLegendHeight))
                Next i
            End If
        Catch ex As Exception

        End Try
        fntSeriesCaptions.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the widest legend caption of chart in pixels plus one, measured with this control's
    ''' graphics and legend font.
    ''' </summary>
    <Description("Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)")> _
    Private Function m_intLegendMaxWidthOneChart(ByVal chart As Super2d3dGraph) As Integer
        Dim lngPos As Long
        Dim lngWidth As Long
        Dim lngtmp As Long
        Dim strTmp As String
        'max caption width
        If Me.m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE Or _
           Me.m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE Then
            ' For surface styles the widest label is taken to be the full range text formatted
            ' like the band labels, independent of chart.
            strTmp = m_dblSeriesMinY.ToString(Me.m_YAxisNumericFormat) & "..." & m_dblSeriesMaxY.ToString(Me.m_YAxisNumericFormat)
            Return CInt(_g.MeasureString(strTmp, m_LegendFont).Width + 1)
        End If
        ' The style comes from this control. The items-legend flag, the pie test and the
        ' captions are read from chart.
        If chart.ShowItemsLegend And chart.IsPie Then
            ' Pie item captions are read from the m_arrItemsLegend field of chart, indexed up to
            ' the bound of its ItemsLegend.
            For lngPos = 0 To UBound(chart.ItemsLegend, 1)
                lngtmp = CLng(_g.MeasureString(chart.m_arrItemsLegend(lngPos), m_LegendFont).Width)
                If lngtmp > lngWidth Then
                    lngWidth = lngtmp
                End If
            Next lngPos

        Else
            'series legend
            For lngPos = 0 To UBound(chart.SeriesLegend, 1)
                lngtmp = CLng(_g.MeasureString(chart.SeriesLegend(lngPos), m_LegendFont).Width)
                If lngtmp > lngWidth Then
                    lngWidth = lngtmp
                End If
            Next lngPos
        End If
        Return CInt(lngWidth + 1)
    End Function

    ''' <summary>
    ''' With several composed charts the widest caption across all of them is used; with one or
    ''' none, this control is measured instead of m_Charts(1).
    ''' </summary>
    Private Function m_intLegendMaxWidth() As Integer
        'series legend
        Dim intWidth, i As Integer
        If m_Charts.Count > 1 Then
            intWidth = 0
            For i = 1 To m_Charts.Count
                Dim intTmpWidth As Integer = m_intLegendMaxWidthOneChart(m_Charts(i))
                If intTmpWidth > intWidth Then
                    intWidth = intTmpWidth
                End If
            Next
        Else
            intWidth = m_intLegendMaxWidthOneChart(Me)
        End If
        Return intWidth
    End Function
#End Region
#Region "Drawing data values"
    ''' <summary>
    ''' Measures the maximum Y value as its default string, with no numeric format applied, in the
    ''' values font.
    ''' </summary>
    Protected Function m_intValuesMaxWidth() As Integer
        Return CInt(_g.MeasureString(CStr(m_dblSeriesMaxY), m_ValuesFont).Width)
    End Function
#End Region
#Region "Datatable"

    ''' <summary>
    ''' Returns the width the data table item column needs for chart: the widest item caption when
    ''' items are shown, and the formatted max and min Y values.
    ''' </summary>
    <Description("Calcula el ancho máximo de los items en el datatable (composición)")> _
    Private Function m_intDatatableItemsMaxWidthOneChart(ByVal chart As Super2d3dGraph) As Integer
        Dim lngPos As Long
        Dim lngWidth As Long
        Dim lngtmp As Long
        Dim sz As SizeF
        ' The items, pie and Gantt conditions are read from this control, while the captions come
        ' from chart.
        If m_blnItemsLegend Or m_blnIsPie() Or m_lngStyle = STYLE2D3D.STYLE2D_GANTT Then
            'series legend
            For lngPos = 0 To UBound(chart.ItemsLegend, 1)
                sz = _g.MeasureString(chart.m_arrItemsLegend(lngPos), m_DataTableFont)
                lngtmp = CLng(sz.Width)
                If lngtmp > lngWidth Then
                    lngWidth = lngtmp
                End If
            Next lngPos
        End If
        ' Both extremes are measured because either can be wider, e.g. max 5 but min -120 makes
        ' "-120" the widest.
        lngWidth = CLng(Math.Max(lngWidth, _g.MeasureString(chart.SeriesMaxY.ToString(Me.m_strValuesFormat), m_DataTableFont).Width))
        sz = _g.MeasureString(chart.SeriesMinY.ToString(Me.m_strValuesFormat), m_DataTableFont)
        lngWidth = CLng(Math.Max(lngWidth, sz.Width))

        Return CInt(lngWidth)
    End Function
    ''' <summary>
    ''' Takes the widest item column over all composed charts, or over this control alone, then
    ''' widens it for any additional row values.
    ''' </summary>
    Private Function m_intDataTableItemsMaxWidth() As Integer
        Dim intWidth, intTmpWidth, i, j As Integer
        intWidth = 0
        If m_Charts.Count > 1 Then
            For i = 1 To m_Charts.Count
                intTmpWidth = m_intDatatableItemsMaxWidthOneChart(m_Charts(i))
                If intTmpWidth > intWidth Then
                    intWidth = intTmpWidth
                End If
            Next
        Else
            intWidth = m_intDatatableItemsMaxWidthOneChart(Me)
        End If
        ' The additional row values array is zero-based, hence the j - 1 index.
        If Not m_DataTableAdditionalRowValues Is Nothing Then
            For j = 1 To m_DataTableAdditionalRowValues.Length
                intTmpWidth = CInt(_g.MeasureString(m_DataTableAdditionalRowValues(j - 1), m_DataTableFont).Width)
                If intTmpWidth > intWidth Then
                    intWidth = intTmpWidth
                End If
            Next
        End If
        Return intWidth
    End Function

    ''' <summary>
    ''' Returns the widest series caption of chart in the data table font, without the one-pixel
    ''' margin the legend width adds.
    ''' </summary>
    <Description("Calcula el ancho máximo de la leyenda para la gráfica indicada (composición)")> _
    Private Function m_intDatatableLegendMaxWidthOneChart(ByVal chart As Super2d3dGraph) As Integer
        Dim lngPos As Long
        Dim lngWidth As Long
        Dim lngtmp As Long
        'max caption width
        'series legend
        For lngPos = 0 To UBound(chart.SeriesLegend, 1)
            lngtmp = CLng(_g.MeasureString(chart.SeriesLegend(lngPos), m_DataTableFont).Width)
            If lngtmp > lngWidth Then
                lngWidth = lngtmp
            End If
        Next lngPos
        Return CInt(lngWidth)
    End Function

    ''' <summary>
    ''' Returns the width of the data table's series caption column, combining all composed charts
    ''' or this control alone.
    ''' </summary>
    Private Function m_intDatatableLegendMaxWidth() As Integer
        'series datatable
        Dim intWidth, intTmpWidth, i As Integer
        If m_Charts.Count > 1 Then
            intWidth = 0
            For i = 1 To m_Charts.Count
                intTmpWidth = m_intDatatableLegendMaxWidthOneChart(m_Charts(i))
                If intTmpWidth > intWidth Then
                    intWidth = intTmpWidth
                End If
            Next
        Else
            intWidth = m_intDatatableLegendMaxWidthOneChart(Me)
        End If

        ' The additional row title sits in the same column, so its width also counts when it is
        ' not empty.
        If m_DataTableAdditionalRowTitle <> "" Then
            intTmpWidth = CInt(_g.MeasureString(m_DataTableAdditionalRowTitle, m_DataTableFont).Width)
            If intTmpWidth > intWidth Then
                intWidth = intTmpWidth
            End If
        End If

        Return intWidth
    End Function

#End Region
End Class
