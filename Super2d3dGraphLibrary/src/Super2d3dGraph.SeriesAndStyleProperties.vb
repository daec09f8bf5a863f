' Holds the data and appearance settings of the chart control and the code that puts its rendered
' bitmap on screen. Most setters store the value in a backing field and call m_RefreshGraph.
' Setters that change the data or the per-series styles also raise m_blnDirtyParameters, and the
' Series and Style setters additionally recompute through m_DoCalc and rebuild the context menu.
' Per-item colors live in a jagged array of color lists, where Color.Transparent marks an item
' with no color of its own. The drawing surface m_surface gets a point-unit Graphics sized from
' m_lngResolution, and OnPaintBackground either stretches it onto the control or blits it 1:1,
' while m_DoCalcMulti derives Y extremes and sums for series whose items are arrays.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    Public Property Resolution() As Integer
        Get
            Return m_lngResolution
        End Get
        Set(ByVal Value As Integer)
            m_lngResolution = Value
            ' Discards the current surface bitmap whenever the resolution changes. This is the
            ' only setter here that passes True to m_RefreshGraph.
            m_surface = Nothing
            m_RefreshGraph(True)
        End Set
    End Property

    Public Property ShowSurface() As Boolean
        Get
            Return m_blnSurface
        End Get
        Set(ByVal Value As Boolean)
            m_blnSurface = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowSolidColors() As Boolean
        Get
            Return m_blnSolidColor
        End Get
        Set(ByVal Value As Boolean)
            m_blnSolidColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowDataTable() As Boolean
        Get
            Return m_blnDataTable
        End Get
        Set(ByVal Value As Boolean)
            m_blnDataTable = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesLegend() As String()
        Get
            Return m_arrSeriesLegend
        End Get
        Set(ByVal Value As String())
            m_arrSeriesLegend = Value
            ' Legend text changes raise the dirty flag along with the redraw, unlike the pure
            ' display toggles above.
            m_blnDirtyParameters = True
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ItemsLegend() As String()
        Get
            Return m_arrItemsLegend
        End Get
        Set(ByVal Value As String())
            m_arrItemsLegend = Value
            m_blnDirtyParameters = True
            m_RefreshGraph(False)
        End Set
    End Property

    <System.ComponentModel.Description("Additional inner margin between the legend and the chart. Useful for 3D charts.")> _
    Public Property LegendInnerPadding() As Integer
        Get
            Return m_LegendInnerPadding
        End Get
        Set(ByVal Value As Integer)
            m_LegendInnerPadding = Value
            m_RefreshGraph(False)
        End Set
    End Property

    <System.ComponentModel.Description("Specify the number of rows/ranges of the legend for XYZ Surface charts")> _
    Public Property LegendColorChartSteps() As Integer
        Get
            Return m_LegendColorChartSteps
        End Get
        Set(ByVal Value As Integer)
            m_LegendColorChartSteps = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property LegendColor() As Color
        Get
            Return m_LegendColor
        End Get
        Set(ByVal Value As Color)
            m_LegendColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of m_DataTableHeight, open to the class and to subclasses.
    ''' </summary>
    Protected ReadOnly Property DataTableHeight() As Long
        Get
            Return m_DataTableHeight
        End Get
    End Property

    Public Property ShowLegend() As Boolean
        Get
            Return m_blnLegend
        End Get
        Set(ByVal Value As Boolean)
            m_blnLegend = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property CastShadows() As Boolean
        Get
            Return m_blnShadow
        End Get
        Set(ByVal Value As Boolean)
            m_blnShadow = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesFillStyle() As Brush()
        Get
            Return m_arrSeriesFillStyle
        End Get
        Set(ByVal Value As Brush())
            m_arrSeriesFillStyle = Value
            ' Records whether explicit brushes were supplied. Assigning Nothing clears the flag,
            ' and SeriesColor also resets it to False.
            m_blnSeriesFillStyleSet = Not (Value Is Nothing)
            m_blnDirtyParameters = True
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesLineStyle() As Pen()
        Get
            Return m_arrSeriesLineStyle
        End Get
        Set(ByVal Value As Pen())
            m_arrSeriesLineStyle = Value
            m_blnDirtyParameters = True
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Sets a single default pen and drops the per-series pen array so that no per-series pen
    ''' overrides it. Unlike the property setters, it triggers no refresh.
    ''' </summary>
    Public Sub SetAllSeriesLineStyle(ByVal p As Pen)
        m_SeriesLineStyleDefault = p
        m_arrSeriesLineStyle = Nothing
        m_blnDirtyParameters = True
    End Sub

    Public Sub ItemColorSet(ByVal serieIndex As Integer, ByVal itemIndex As Integer, ByVal color As Color)
        Dim i As Integer
        ' The item index is checked against the count of the first series, whichever series is
        ' being addressed.
        If serieIndex < 0 Or serieIndex >= m_arrSeries.Length Or itemIndex < 0 Or itemIndex >= m_arrSeries(0).Count Then Return
        ' Grows the outer array when it is missing or shorter than the series array. ReDim takes
        ' an upper bound, so with 3 series it ends up with 4 slots (0 to 3). Slots kept by
        ' Preserve keep their lists, and only empty slots get new ones.
        If m_ItemsColor Is Nothing OrElse m_ItemsColor.Length < m_arrSeries.Length Then
            ReDim Preserve m_ItemsColor(m_arrSeries.Length)
            For i = 0 To m_ItemsColor.Length - 1
                If m_ItemsColor(i) Is Nothing Then m_ItemsColor(i) = New Generic.List(Of Color)
            Next
        End If
        ' Pads the series' list with Transparent up to itemIndex. For example, a list of 2 entries
        ' with itemIndex 4 gains entries 2, 3 and 4, and entry 4 is then overwritten with the
        ' color.
        While m_ItemsColor(serieIndex).Count <= itemIndex
            m_ItemsColor(serieIndex).Add(Color.Transparent)
        End While
        m_ItemsColor(serieIndex)(itemIndex) = color
    End Sub

    Public Function ItemColorGet(ByVal serieIndex As Integer, ByVal itemIndex As Integer) As Color
        ' Each level is checked before it is indexed, so a series or item that never had a color
        ' set falls through to Transparent instead of throwing.
        If IsArray(m_ItemsColor) AndAlso m_ItemsColor.Length > serieIndex AndAlso m_ItemsColor(serieIndex) IsNot Nothing AndAlso m_ItemsColor(serieIndex).Count > itemIndex Then
            Return m_ItemsColor(serieIndex)(itemIndex)
        Else
            Return Color.Transparent
        End If
    End Function

    ''' <summary>
    ''' Clears a color by writing Transparent back in place, so the list never shrinks and later
    ''' indices keep their positions.
    ''' </summary>
    Public Sub ItemColorRemove(ByVal serieIndex As Integer, ByVal itemIndex As Integer)
        If serieIndex < 0 Or serieIndex >= m_arrSeries.Length Or itemIndex < 0 Or itemIndex >= m_arrSeries(0).Count Then Return
        If m_ItemsColor IsNot Nothing Then
            ' Nothing to clear when the color store was never grown to cover all series or this
            ' item was never padded in.
            If m_ItemsColor.Length < m_arrSeries.Length Then Return
            If m_ItemsColor(serieIndex).Count <= itemIndex Then Return
            m_ItemsColor(serieIndex)(itemIndex) = Color.Transparent
        End If
    End Sub

    Public Property Series() As ArrayList()
        Get
            Return m_arrSeries
        End Get
        Set(ByVal Value As ArrayList())
            m_caption = Nothing
            ' The selection is cleared only when no data source is set.
            If m_DataSource Is Nothing Then SelectionClear()
            m_arrSeries = Value
            ' The order matters: the new arrays are stored and the cached doubles invalidated
            ' before m_DoCalc runs, so the calculation sees the new data. The redraw and the menu
            ' rebuild follow the calculation.
            m_blnComputedDoublesValid = False
            m_blnDirtyParameters = True
            Me.m_DoCalc()
            m_RefreshGraph(False)
            Me.m_RefreshContextualMenu()
        End Set
    End Property

    ' Acepta una cadena con numeros. Ej: '1,2,3;15,20,16;18,30' con varias series separadas
    ' por ";" y cada serie con sus valores separados por comas. (v15.0.1)
    Public WriteOnly Property SeriesFromString() As String
        Set(ByVal strInput As String)
            ' Each ';'-separated piece becomes one ArrayList and each ','-separated piece one
            ' Double parsed by Val, which reads only a leading number. For "4,x5;", v holds "4,x5"
            ' and "", which gives series {4, 0} and a second series {0}. A trailing ';' therefore
            ' adds an extra one-value series.
            Dim v As String() = strInput.Split(CChar(";"))
            Dim colSeries(v.Length - 1) As ArrayList
            Dim arrValues As String()
            Dim i, j As Integer
            For i = 1 To v.Length
                arrValues = v(i - 1).Split(CChar(","))
                colSeries(i - 1) = New ArrayList
                For j = 1 To arrValues.Length
                    Try
                        colSeries(i - 1).Add(Val(arrValues(j - 1)))
                    Catch
                        ' The fallback stores an Integer 0, whereas Val results are Doubles.
                        colSeries(i - 1).Add(0)
                    End Try
                Next
            Next
            ' Assigning through the Series property, not the field, runs its full recompute,
            ' redraw and menu-rebuild sequence.
            Series = colSeries
        End Set
    End Property

    Public Property ShowDividersY() As Boolean
        Get
            Return m_blnShowDividersY
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersY = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Reads the same field as ShowDividersY. ZAxisShowDividers and ShowDividersZ likewise share
    ''' m_blnShowDividersZ.
    ''' </summary>
    <Obsolete("Use ShowDividersY instead.")> _
    Public ReadOnly Property YAxisShowDividers() As Boolean
        Get
            Return m_blnShowDividersY
        End Get
    End Property

    Public Property ZAxisShowDividers() As Boolean
        Get
            Return m_blnShowDividersZ
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersZ = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesPointStyle() As STYLEPOINT()
        Get
            Return m_SeriesPointStyle
        End Get
        Set(ByVal Value As STYLEPOINT())
            m_SeriesPointStyle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesPointSize() As Integer()
        Get
            Return m_SeriesPointSize
        End Get
        Set(ByVal Value As Integer())
            m_SeriesPointSize = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesPointColor() As Color()
        Get
            Return m_SeriesPointColor
        End Get
        Set(ByVal Value As Color())
            m_SeriesPointColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SeriesColor() As Color()
        Get
            Return m_arrSeriesColor
        End Get
        Set(ByVal Value As Color())
            Dim lngI As Integer
            m_arrSeriesColor = Value
            ' Explicit colors take precedence, so the flag set by SeriesFillStyle is cleared here.
            m_blnSeriesFillStyleSet = False
            m_blnDirtyParameters = True
            ' Only arrays that already exist are rewritten. Neither array is created or resized
            ' here, and only the shorter of the two lengths is touched. With 4 colors and 2
            ' brushes, only brushes 0 and 1 are replaced.
            If IsArray(m_arrSeriesFillStyle) Then
                For lngI = 0 To Min(m_arrSeriesColor.Length, m_arrSeriesFillStyle.Length) - 1
                    m_arrSeriesFillStyle(lngI) = New SolidBrush(m_arrSeriesColor(lngI))
                Next
            End If
            If IsArray(m_arrSeriesLineStyle) Then
                For lngI = 0 To Min(m_arrSeriesColor.Length, m_arrSeriesLineStyle.Length) - 1
                    If m_arrSeriesLineStyle(lngI) IsNot Nothing Then
                        ' The new pen takes the series color but keeps the old pen's width. A
                        ' missing pen is created at the default width.
                        m_arrSeriesLineStyle(lngI) = New Pen(m_arrSeriesColor(lngI), m_arrSeriesLineStyle(lngI).Width)
                    Else
                        m_arrSeriesLineStyle(lngI) = New Pen(m_arrSeriesColor(lngI))
                    End If
                Next
            End If
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property YAxisDividersCount() As Long
        Get
            Return m_lngNumDividersY
        End Get
        Set(ByVal Value As Long)
            m_lngNumDividersY = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property XAxisDividersCount() As Long
        Get
            Return m_lngNumDividersX
        End Get
        Set(ByVal Value As Long)
            m_lngNumDividersX = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal Value As Color)
            m_BorderColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowValues() As Boolean
        Get
            Return m_blnShowValues
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowValues = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowDividersX() As Boolean
        Get
            Return m_blnShowDividersX
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersX = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShowDividersZ() As Boolean
        Get
            Return m_blnShowDividersZ
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowDividersZ = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property Style() As STYLE2D3D
        Get
            Return m_lngStyle
        End Get
        Set(ByVal Value As STYLE2D3D)
            m_lngStyle = Value
            m_caption = Nothing
            ' Changing the style resets the three XYZ view angles to these fixed values and clears
            ' the caption. It then clears the selection, recomputes, rebuilds the menu and
            ' redraws, in that order.
            m_XYZ_YAngle = 0.6283184885978699
            m_XYZ_XAngle = 0.3141593039035797
            m_XYZ_ZAngle = 0
            m_blnDirtyParameters = True
            m_blnComputedDoublesValid = False
            m_SelectionClear()
            m_DoCalc()
            m_RefreshContextualMenu()
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal strTitleNew As String)
            m_strTitle = strTitleNew
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property TitleFont() As System.Drawing.Font
        Get
            Return m_TitleFont
        End Get
        Set(ByVal Font As System.Drawing.Font)
            m_TitleFont = Font
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ValuesFont() As System.Drawing.Font
        Get
            Return m_ValuesFont
        End Get
        Set(ByVal Font As System.Drawing.Font)
            m_ValuesFont = Font
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property TitleColor() As System.Drawing.Color
        Get
            Return m_TitleColor
        End Get
        Set(ByVal Color As System.Drawing.Color)
            m_TitleColor = Color
            m_RefreshGraph(False)
        End Set
    End Property

    <System.ComponentModel.Description("Sets the quality of the chart rendering. See also QualityMarkers.")> _
    Public Property Quality() As SmoothingMode
        Get
            Return m_Quality
        End Get
        Set(ByVal Value As SmoothingMode)
            m_Quality = Value
            m_RefreshGraph(False)
        End Set
    End Property

    <System.ComponentModel.Description("Sets the quality of selection, markers and highlight rendering.")> _
    Public Property QualityMarkers() As SmoothingMode
        Get
            Return m_QualityMarkers
        End Get
        Set(ByVal Value As SmoothingMode)
            m_QualityMarkers = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property WallStyle() As STYLEWALLS
        Get
            Return m_WallsStyle
        End Get
        Set(ByVal Value As STYLEWALLS)
            m_WallsStyle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property Depth() As Integer
        Get
            Return m_intDepth
        End Get
        Set(ByVal Value As Integer)
            m_intDepth = Value
            m_RefreshGraph(False)
        End Set
    End Property

    REM // X and Y angle of view
    Public Property SlantX() As Double
        Get
            Return m_sngSlantX
        End Get
        Set(ByVal Value As Double)
            ' The slant is clamped to at least 5 and stored as Single. A value of 2 becomes 5, and
            ' 12.5 is kept.
            m_sngSlantX = CSng(Max(5, Value))
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property SlantY() As Double
        Get
            Return m_sngSlantY
        End Get
        Set(ByVal Value As Double)
            m_sngSlantY = CSng(Max(5, Value))
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' The color is kept in the control's own field instead of the base UserControl property.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            m_BackColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property BackStyle() As STYLEBACKGROUND
        Get
            Return m_BackStyle
        End Get
        Set(ByVal Value As STYLEBACKGROUND)
            m_BackStyle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property GridBackgroundImage() As System.Drawing.Image
        Get
            Return m_GridBackgroundImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_GridBackgroundImage = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property GridBackgroundImageTransparency() As Integer
        Get
            Return m_GridBackgroundImageTransparency
        End Get
        Set(ByVal Value As Integer)
            m_GridBackgroundImageTransparency = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property Image() As Bitmap
        Get
            Return m_surface
        End Get
        Set(ByVal Value As Bitmap)
            ' Replaces the surface and rebuilds its Graphics context before invalidating. No
            ' m_RefreshGraph call is made, so the supplied bitmap is what gets painted.
            m_surface = Value
            Me.PrepareGraphicsContext()
            Me.Invalidate()
        End Set
    End Property

    ' VB.NET. Cuando ya hay contenido no cambian el tamaño del objeto de forma correcta (bug.net).
    ' Como workaround se hace un resize del _g
    Public Sub PrepareGraphicsContext()
        ' Converts the bitmap's pixel size into points at the current resolution. For example, 600
        ' px at 144 gives 600 * 72 / 144 = 300 points, and at 72 the point size equals the pixel
        ' size. m_surface must be set and m_lngResolution nonzero.
        Dim lngWidth As Integer = CInt(m_surface.Width * 72 / m_lngResolution)
        Dim lngHeight As Integer = CInt(m_surface.Height * 72 / m_lngResolution)
        Dim g As Graphics
        g = Graphics.FromImage(m_surface)
        ' Point units make the point-sized width and height passed below match the bitmap, and the
        ' quality setting is reapplied after the new context is prepared.
        g.PageUnit = GraphicsUnit.Point
        _g.Prepare(g, lngWidth, lngHeight)
        ToggleQuality(m_Quality)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' When no surface exists yet nothing is painted, not even the base background.
        If m_surface IsNot Nothing Then
            ' At any resolution other than 72, the surface is scaled to the control's size. The
            ' interpolation follows m_Quality, from bicubic for HighQuality down to
            ' nearest-neighbour for HighSpeed. Other SmoothingMode values leave the Graphics'
            ' current interpolation mode as it is.
            If m_lngResolution <> 72 Then
                Select Case m_Quality
                    Case SmoothingMode.HighQuality
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    Case SmoothingMode.AntiAlias
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                    Case SmoothingMode.Default
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.High
                    Case SmoothingMode.HighSpeed
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                End Select
                e.Graphics.DrawImage(m_surface, 0, 0, Me.Width, Me.Height)
            Else
                ' At 72 the surface is copied without scaling through the GDI blit.
                DrawImageFast(e.Graphics, _g.g, m_surface)
            End If
        End If
    End Sub

    Friend Sub DrawImageFast(ByVal destination As Graphics, ByVal sourceGraphics As Graphics, ByVal sourceBitmap As Bitmap)
        ' Mono's libgdiplus has no GDI32 BitBlt: there the surface is drawn 1:1 through GDI+.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then destination.DrawImageUnscaled(sourceBitmap, 0, 0) : Return
        ' Both device contexts stay locked until released at the end, and neither Graphics object
        ' may be drawn on while they are held.
        Dim hdc As IntPtr = destination.GetHdc()
        Dim hdc2 As IntPtr = sourceGraphics.GetHdc()
        ' GetHbitmap creates a separate GDI bitmap, which is selected into the source DC so that
        ' BitBlt can read from it.
        Dim hbitmp2 As IntPtr = sourceBitmap.GetHbitmap()
        Dim hbitmpOld As IntPtr = SelectObject(hdc2, hbitmp2)
        ' SRCCOPY of an area the size of the control, from the top-left of the source to the
        ' top-left of the destination, regardless of the bitmap's own size.
        BitBlt(hdc, 0, 0, Me.Width, Me.Height, hdc2, 0, 0, &HCC0020)
        ' The previous object is restored before DeleteObject, because GDI cannot delete a bitmap
        ' that is still selected into a DC. The DCs are then released in reverse order of
        ' acquisition.
        SelectObject(hdc2, hbitmpOld)
        DeleteObject(hbitmp2)
        sourceGraphics.ReleaseHdc(hdc2)
        destination.ReleaseHdc(hdc)
    End Sub

    <System.ComponentModel.Description("Realiza cálculos de un array con valores multidimensionales " & _
    "previos al dibujado de la gráfica, tales como máximos, mínimos, totales, etc.")> _
    Private Sub m_DoCalcMulti()
        Dim intI As Integer
        Dim intK As Integer
        Dim enumSerie As IEnumerator
        ' Each item of a series must be an indexable array, reached through late binding. Only the
        ' first element of the first item of the first series is tested. If it is not numeric, the
        ' method leaves all earlier results untouched.
        If Not IsNumeric(m_arrSeries(0)(0)(0)) Then Exit Sub
        ' Max and min are seeded from that first element so that any later value can replace them.
        m_dblSeriesMaxY = m_arrSeries(0)(0)(0)
        m_dblSeriesMinY = m_arrSeries(0)(0)(0)

        ' One absolute-value sum per series. ReDim without Preserve starts every sum at zero.
        ReDim m_dblSeriesRangeSumY(UBound(m_arrSeries))
        For intI = 0 To UBound(m_arrSeries)
            enumSerie = m_arrSeries(intI).GetEnumerator
            While enumSerie.MoveNext
                For intK = 0 To UBound(enumSerie.Current)
                    If enumSerie.Current(intK) > m_dblSeriesMaxY Then m_dblSeriesMaxY = enumSerie.Current(intK)
                    If enumSerie.Current(intK) < m_dblSeriesMinY Then m_dblSeriesMinY = enumSerie.Current(intK)
                    ' Negative values add their magnitude, so items {1, -2} and {3} give a sum of
                    ' 6, a max of 3 and a min of -2.
                    m_dblSeriesRangeSumY(intI) += Math.Abs(enumSerie.Current(intK))
                Next
            End While
        Next

        ' A fixed scale replaces the data extremes for the range and middle below, but the
        ' per-series sums keep the data values.
        If m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED Then
            m_dblSeriesMinY = m_YAxisScaleMinimum
            m_dblSeriesMaxY = m_YAxisScaleMaximum
        End If

        ' Obtenemos el rango de la variable Y
        m_dblSeriesRangeY = Abs(m_dblSeriesMaxY - m_dblSeriesMinY)

        ' Si el rango Y es cero, lo ponemos a uno para evitar división por cero
        If (m_dblSeriesRangeY = 0) Then m_dblSeriesRangeY = 1

        ' Obtenemos el punto medio del eje Y
        If (m_dblSeriesMaxY * m_dblSeriesMinY > 0) Then
            ' A product above zero means both ends have the same sign and neither is zero, so the
            ' middle is 0; min 1 and max 5 give 0. Otherwise the middle is the magnitude of the
            ' minimum: min -2 and max 3 give a product of -6 and a middle of 2.
            m_dblSeriesMiddleY = 0
        Else
            ' This also covers a min of exactly zero, which gives 0.
            m_dblSeriesMiddleY = Abs(m_dblSeriesMinY)
        End If

    End Sub


End Class
