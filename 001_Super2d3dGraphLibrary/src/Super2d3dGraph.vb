Option Strict Off
Option Explicit On
Imports System.Drawing.Printing

<System.Drawing.ToolboxBitmap(GetType(Super2d3dGraph))>
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' Hidden by default and anchored to no edge, so it keeps its designer position when the
    ''' control is resized unless code moves it.
    ''' </summary>
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Menu captions for the chart styles in English; names holds the list that menu clicks are
    ''' looked up in.
    ''' </summary>
    Private names_English() As String

    Private names_Spanish() As String

    ''' <summary>
    ''' Chart style captions looked up by menu text; position i here must match position i in
    ''' values.
    ''' </summary>
    Private names() As String

    ''' <summary>
    ''' Chart styles in the same order as names, so a caption's index in names gives its style here.
    ''' </summary>
    Private values() As STYLE2D3D
    Private chartDimensions() As Integer

    ''' <summary>
    ''' Captions for the extra calculations in English; additionalCalculations holds the list that
    ''' clicks are matched against.
    ''' </summary>
    Private additionalCalculations_English() As String

    Private additionalCalculations_Spanish() As String
    Private additionalCalculations() As String
    ''' <summary>
    ''' Calculations in the same order as additionalCalculations; the two arrays are indexed
    ''' together.
    ''' </summary>
    Private additionalCalculations_Values() As CALCULATION

    Private backgroundStyles_English() As String

    Private backgroundStyles_Spanish() As String
    Private backgroundStyles() As String
    ''' <summary>
    ''' Background styles in the same order as backgroundStyles; the two arrays are indexed
    ''' together.
    ''' </summary>
    Private backgroundStyles_Values() As STYLEBACKGROUND

    Friend m_lngStyle As STYLE2D3D
    Friend m_arrSeries() As ArrayList
    Friend m_arrSeriesSum() As Double
    Friend m_arrSeriesAcum() As ArrayList
    Friend m_dblSeriesMaxYAcum As Double
    Friend m_dblSeriesMinYAcum As Double
    Friend m_dblSeriesRangeYAcum As Double
    Friend m_dblSeriesMiddleYAcum As Double
    Friend m_dblSeriesRangeSumY() As Double
    Friend m_dblSeriesRangeSumX() As Double
    Friend m_arrSeriesColor() As Color
    Friend m_arrSeriesLineStyle() As Pen
    Friend m_arrSeriesFillStyle() As Brush
    Friend m_dblSeriesMaxY As Double
    Friend m_dblSeriesMinY As Double
    Friend m_dblSeriesRangeY As Double
    Friend m_dblSeriesMiddleY As Double
    Friend m_dblSeriesMaxX As Double
    Friend m_dblSeriesMinX As Double
    Friend m_dblSeriesRangeX As Double
    Friend m_dblSeriesMiddleX As Double
    Friend m_dblSeriesMaxZ As Double
    Friend m_dblSeriesMinZ As Double
    Friend m_dblSeriesRangeZ As Double
    Friend m_dblSeriesMiddleZ As Double
    Friend m_surface As Bitmap
    Friend m_strTitle As String
    Friend m_strLegendCaption As String
    Friend m_arrSeriesLegend() As String
    Friend m_arrItemsLegend() As String
    Friend m_LegendFont As Font
    Friend m_LegendColor As Color
    Friend m_TitleFont As Font
    Friend m_ValuesFont As Font
    Friend m_ValuesColor As Color
    Friend m_ValuesBackColor As Color
    Friend m_TitleColor As Color
    Friend m_lngNumDividersY As Long
    Friend m_blnShowDividersX As Boolean
    Friend m_lngNumX As Long
    Friend m_blnShowValues As Boolean
    Friend m_BorderColor As Color
    Friend m_BackColor As Color
    Friend m_BackStyle As STYLEBACKGROUND
    Friend m_blnShadow As Boolean
    Friend m_blnLegend As Boolean
    Friend m_blnDataTable As Boolean
    Friend m_DataTableFont As Font
    Friend m_strDataTableCaption As String
    Friend m_DataTableColor As Color
    Friend m_lngResolution As Integer
    Friend m_blnSolidColor As Boolean
    Friend m_strValuesFormat As String
    Friend m_ValuesStyle As STYLECAPTION
    Friend m_sngSlantX As Single
    Friend m_sngSlantY As Single
    Friend m_Quality As System.Drawing.Drawing2D.SmoothingMode
    Friend m_blnSurface As Boolean
    Friend m_WallsStyle As STYLEWALLS
    Friend m_blnItemsLegend As Boolean
    Friend m_blnAutoRefresh As Boolean
    Friend m_blnXAxis As Boolean
    Friend m_arrCalculation() As Double
    Friend m_CalculationStyle As CALCULATION
    Friend m_CalculationLineStyle As Pen
    Friend m_ValuesLocationStyle As STYLECAPTIONLOCATION
    Friend m_WallsBackStyle As STYLEWALLBACKGROUND
    Friend m_WallsBackColorPrincipal As Color
    Friend m_WallsBackColorSecondary As Color
    Friend m_DataTableBackColor As Color
    Friend m_PointStyle As STYLEPOINT
    Friend m_PointSize As Integer
    Friend m_BubbleMaxRadius As Integer
    Friend m_LicenseActivated As Boolean
    Friend m_blnXAxisLabelsRotated As Boolean
    Friend m_blnYAxisLabelsRotated As Boolean
    Friend m_blnMarkHighest As Boolean
    Friend m_blnMarkLowest As Boolean
    Friend m_YAxisNumericFormat As String
    Friend m_YAxisScaleMode As SCALEMODE
    Friend m_YAxisScaleMinimum As Double
    Friend m_YAxisScaleMaximum As Double
    Friend m_XAxisNumericFormat As String
    Friend m_XAxisScaleMode As SCALEMODE
    Friend m_XAxisScaleMinimumNumeric As Double
    Friend m_XAxisScaleMaximumNumeric As Double
    Friend m_XAxisScaleMinimumDateTime As Date
    Friend m_XAxisScaleMaximumDateTime As Date
    Friend m_arrSeriesPictures() As Image
    Friend m_GridBackgroundImage As Image
    Friend m_GridBackgroundImageTransparency As Integer
    Friend m_arrItemsHighlight() As String
    Friend m_ValuesAlignment As StringAlignment
    Friend m_YAxisTitle As String
    Friend m_YAxisTitleFont As Font
    Friend m_XAxisTitle As String
    Friend m_XAxisTitleFont As Font
    Friend m_LegendAlignment As STYLEALIGNMENT
    Friend m_intDepth As Integer
    Friend m_blnShowPoints As Boolean
    Friend m_intHoleSize As Integer
    Friend m_sngThickness As Double
    Friend m_blnAllowBuiltinDialog As Boolean
    Friend m_BultInDialogLanguage As LANGUAGE
    Friend m_strLicenseeInfo As String
    Friend m_YAxisValuesFont As Font
    Friend m_XAxisValuesFont As Font
    Friend m_intMarginRight As Integer
    Friend m_intMarginLeft As Integer
    Friend m_intMarginTop As Integer
    Friend m_intMarginBottom As Integer
    Friend m_intXAxisHeight As Integer
    Friend m_YAxisLocation As STYLEYAXISLOCATION
    ''' <summary>
    ''' A Visual Basic Collection, so indexes start at 1, and item 1 is the first chart.
    ''' </summary>
    Friend m_Charts As Collection
    Friend m_YAxisLeftWidth As Integer
    Friend m_YAxisRightWidth As Integer
    Friend m_YAxisCurrentWidth As Integer
    Friend m_blnCompositeMode As Boolean
    Friend m_blnCompositing As Boolean
    Friend m_rectChart As Rectangle
    Friend m_intLegendHeight As Integer
    Friend m_YAxisColor As Color
    Friend m_XAxisColor As Color
    Friend m_LegendBackColor As Color
    Friend m_lngNumDividersX As Long
    Friend m_intShadowOffset As Integer
    Friend m_blnColoredShadows As Boolean
    Friend m_blnShadowSmooth As Boolean
    Friend m_blnShowDividersY As Boolean
    Friend m_blnXAxisLabelsRotated90 As Boolean
    Friend m_blnHotSpots As Boolean
    Friend m_vcc As ValueCaptionRenderer
    Friend m_caption As ValueCaption
    Friend m_HotSpotBackColor As Color
    Friend m_HotSpotColor As Color
    Friend _g As CustomGraphics
    Friend m_blnShowLegendInDatatable As Boolean
    Friend m_XAxisMinDateTime As Date
    Friend m_XAxisMaxDateTime As Date
    Friend m_GaugeBackStyle() As SolidBrush
    Friend m_GaugeBorderStyle() As Pen
    Friend m_GaugeCentralCircleRadius() As Double
    Friend m_GaugeCentralCircleBackStyle() As SolidBrush
    Friend m_GaugeCentralCircleBorderStyle() As Pen
    Friend m_GaugeBigTickStyle() As Pen
    Friend m_GaugeSmallTickStyle() As Pen
    Friend m_GaugeNeedleStyle() As Pen
    Friend m_GaugeMarginFactor As Double
    Friend m_YAxisIndicators() As YAXIS_INDICATORS
    Friend m_arrSeriesBorderStyle() As Pen
    Friend m_YAxisTickLength As Integer
    Friend m_HotSpotCross As Boolean
    Friend m_HotSpotCrossLineStyle As Pen
    Friend m_HotSpotDateTimeFormat As String
    Friend m_HotSpotNumericFormat As String
    Friend m_SurfaceBrushStyle As Brush
    Friend m_GanttTodayLabel As String
    Friend m_GanttTodayDate As Date
    Friend m_DataTableHeight As Long
    Friend m_HotSpotToolTips() As ArrayList
    Friend m_ItemsColor() As List(Of Color)
    Friend m_blnPermisoEscrituraDisco As Boolean
    Friend m_blnItemsLegendSet As Boolean
    Friend m_GridLineStyle As Pen
    Friend m_dblShowValuesMin As Double
    Friend m_dblShowValuesMax As Double
    Friend m_PieBorderStyle As Pen
    Friend m_DataTableStartIndex As Integer
    Friend m_DataTableLastIndex As Integer
    Friend m_DataTableStartIndex_CurrentValue As Integer
    Friend m_DataTableLastIndex_CurrentValue As Integer
    Friend m_lngNumZ As Integer
    Friend m_blnShowDividersZ As Boolean
    Friend m_dblSeriesRangeSumZ() As Double
    Friend m_ZAxisScaleMode As SCALEMODE
    Friend m_ZAxisScaleMinimumNumeric As Double
    Friend m_ZAxisScaleMaximumNumeric As Double
    Friend m_dblSeriesMaxXAcum As Double
    Friend m_dblSeriesMinXAcum As Double
    Friend m_dblSeriesRangeXAcum As Double
    Friend m_dblSeriesMiddleXAcum As Double
    Friend m_blnYAxis As Boolean
    Friend m_blnZAxis As Boolean
    Private m_XYZ_minX As Double
    Private m_XYZ_maxX As Double
    Private m_XYZ_minY As Double
    Private m_XYZ_maxY As Double
    Private m_XYZ_applyScale As Boolean
    Friend m_XYZ_YAngle As Double
    Friend m_XYZ_XAngle As Double
    Friend m_XYZ_ZAngle As Double
    Private m_XYZ_YAngle_LastValue As Double
    Private m_XYZ_cosYAngle As Double
    Private m_XYZ_sinYAngle As Double
    Private m_XYZ_XAngle_LastValue As Double
    Private m_XYZ_cosXAngle As Double
    Private m_XYZ_sinXAngle As Double
    Private m_XYZ_ZAngle_LastValue As Double
    Private m_XYZ_cosZAngle As Double
    Private m_XYZ_sinZAngle As Double
    Friend m_XAxisTickLength As Integer
    Friend m_ZAxisTickLength As Integer
    Friend m_dblSeriesMaxZAcum As Double
    Friend m_dblSeriesMinZAcum As Double
    Friend m_dblSeriesRangeZAcum As Double
    Friend m_dblSeriesMiddleZAcum As Double
    Friend m_lngNumDividersZ As Long
    Friend m_ZAxisNumericFormat As String
    Friend m_ZAxisValuesFont As Font
    Friend m_ZAxisColor As Color
    Friend m_ZAxisTitle As String
    Friend m_ValuesCaptions() As String
    Friend m_ZAxisTitleFont As Font
    Friend m_BackgroundImage As Image
    Friend m_SeriesPointSize() As Integer
    Friend m_SeriesPointStyle() As STYLEPOINT
    Friend m_SurfaceBrushMinBrightness As Double
    Friend m_SurfaceBrushMaxBrightness As Double
    Friend m_sngSeriesGap As Double
    Friend m_blnSeriesFillStyleSet As Boolean
    Friend m_GaugeRangeColors() As ArrayList
    Friend m_GaugeTitles() As String
    Friend m_GaugeTitlesFont As Font
    Friend m_HotSpotHitTestPrecision As Integer
    Friend m_GaugesScaleMode() As SCALEMODE
    Friend m_GaugesScaleMinimum() As Double
    Friend m_GaugesScaleMaximum() As Double
    Friend m_GaugesNumericFormat() As String
    Friend m_GaugesDividersCount() As Integer
    Friend m_GaugesMin() As Double
    Friend m_GaugesMax() As Double
    Friend m_GaugesRange() As Double
    Friend m_FrontLayerShow As Boolean
    Friend m_FrontLayerColor As Color
    Friend m_DataTableAdditionalRowValues() As String
    Friend m_DataTableAdditionalRowTitle As String
    Friend m_blnAnimating As Boolean
    Friend m_HotSpotOutlineEnabled As Boolean
    Friend m_HotSpotOutlineStyle As Pen
    Friend m_ItemsSelected As ArrayList
    Friend m_MouseLastY As Integer
    Friend m_MouseLastX As Integer
    Friend m_SurfaceWireOnly As Boolean
    Friend m_DataSourceMode As DATASOURCE_SCHEME
    Friend WithEvents m_DataSource As System.Windows.Forms.DataGridView
    Friend m_blnDataSourceUpdating As Boolean
    Friend m_blnValueCaptionClickedWasSelected As Boolean
    Friend m_blnZAxisLabelsRotated As Boolean
    Friend m_SurfaceGradientType As SURFACE_GRADIENT_TYPE
    Friend m_SurfaceGradientHueStart As HsbColorUtil
    Friend m_SurfaceGradientHueEnd As HsbColorUtil
    Friend m_SeriesLineStyleDefault As Pen
    Friend m_ZoomEnabled As Boolean
    Friend m_ZoomFactor As Double
    Friend m_ZoomOffsetX As Double
    Friend m_ZoomOffsetY As Double
    Friend m_ZoomTargetFactor As Double
    Friend m_ZoomTargetOffsetX As Double
    Friend m_ZoomTargetOffsetY As Double
    Friend m_ZoomInterval As Double
    Private timerZoom As System.Windows.Forms.Timer
    Private m_ZoomOldChanges As Boolean
    Friend m_ZoomMode As ZOOM_MODE
    Friend m_ZoomXAxisScaleMinOriginal As Double
    Friend m_ZoomXAxisSCaleMaxOriginal As Double
    Friend m_ZoomYAxisScaleMinOriginal As Double
    Friend m_ZoomYAxisScaleMaxOriginal As Double
    Friend m_ZoomOffsetZ As Double
    Friend m_ZoomTargetOffsetZ As Double
    Friend m_ZoomZAxisScaleMinOriginal As Double
    Friend m_ZoomZAxisScaleMaxOriginal As Double
    Friend m_arrSurfaceGradientColors As List(Of Color)
    Friend m_XAxisDirection As Integer
    Friend m_YAxisDirection As Integer
    Friend m_ZAxisDirection As Integer
    Private m_XAxisStart As Double
    Private m_YAxisStart As Double
    Private m_ZAxisStart As Double
    Friend m_XAxisRotationEnabled As Boolean
    Friend m_YAxisRotationEnabled As Boolean
    ''' <summary>
    ''' Declared As Object, so under Option Strict Off any value assigned is boxed, and reading it
    ''' back is late-bound.
    ''' </summary>
    Private m_blnHasDragged As Object
    Private m_blnSelectionClearOnMouseClick As Boolean
    Friend m_SeriesPointColor() As Color
    Friend m_XAxisValues() As Double
    Friend m_YAxisValues() As Double
    Friend m_ZAxisValues() As Double
    Friend m_EnableRectangularSelectionOnDrag As Boolean
    Friend m_dragStartSerie As Integer
    Friend m_dragStartItemIndex As Integer
    Private m_trialX As Integer
    Private m_trialY As Integer
    Private m_trialCounter As Integer
    Friend m_LegendColorChartSteps As Integer
    Friend m_LegendInnerPadding As Integer
    Friend m_HotSpotLabelEnabled As Boolean
    Friend m_AdditionalMarkersManager As AdditionalMarkersManager
    ''' <summary>
    ''' Jagged array, indexed by series first, then two further levels.
    ''' </summary>
    Private m_arrDblSeries()()() As Double
    Private m_blnComputedDoublesValid As Boolean
    Private m_blnDirtyParameters As Boolean
    Private m_valuesFormattedDict As Dictionary(Of Integer, String)
    Private m_penBlack As Pen
    Private m_brushBlack As SolidBrush
    Friend m_HotSpotLabelStyle As HOTSPOT_LABEL_STYLE
    Friend m_HotSpotLabelShadowOffset As Integer
    Friend m_HotSpotLabelShadowColor As Color
    Friend m_HotSpotLabelOffset As PointF
    Friend m_XAxisLabelsDockToChart As Boolean
    Friend m_ZAxisLabelsDockToChart As Boolean
    Private m_blnYAxisRightSide As Boolean
    Private m_sngYAxisWidth As Single
    Friend m_EnableDragItemsWithControl As Boolean
    Private m_blnItemsSelectedDragged As Boolean
    Friend m_SelectionAutoHighlight As Boolean
    Friend m_SelectionAutoHighlightColor As Color
    Friend m_SelectionAutoHighlightLineWidth As Integer
    Private m_SelectionAutoHighlightMinItem As Integer
    Private m_SelectionAutoHighlightMinSerie As Integer
    Private m_SelectionAutoHighlightMaxItem As Integer
    Private m_SelectionAutoHighlightMaxSerie As Integer
    Friend m_SelectionAutoHighlightBounded As Boolean
    Friend m_QualityMarkers As System.Drawing.Drawing2D.SmoothingMode

    Public Event BeginPaint As BeginPaintEventHandler
    Public Event AfterPaint As AfterPaintEventHandler
    Public Event ValueClick As ValueClickEventHandler
    Public Event ValueMouseOver As ValueMouseOverEventHandler
    Public Event SelectionDragStart As SelectionDragStartEventHandler
    Public Event SelectionDragEnd As SelectionDragEndEventHandler

    Private m_arrLegendCaptions() As String
    Private m_arrLegendColors() As Brush
    Protected gp As System.Drawing.Drawing2D.GraphicsPath

    ''' <summary>
    ''' Declare Auto lets the runtime pick the ANSI or Unicode form of each GDI entry point.
    ''' </summary>
    Public Declare Auto Function BitBlt Lib "GDI32.DLL" Alias "BitBlt" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    Public Declare Auto Function SelectObject Lib "gdi32" Alias "SelectObject" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    ''' <summary>
    ''' Under GDI rules, an object must not be deleted while it is still selected into a device
    ''' context. Select the previous handle back before deleting it.
    ''' </summary>
    Public Declare Auto Function DeleteObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Only managed cleanup runs when disposing is True. The finalizer path goes straight to the
    ''' base class.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not m_DataSource Is Nothing Then
                ' Detaching from the grid keeps a grid that outlives this control from calling its
                ' handlers after disposal. Removing a handler that was never attached has no
                ' effect.
                RemoveHandler m_DataSource.CellValueChanged, AddressOf Me.m_DataSource_CellValueChanged
                RemoveHandler m_DataSource.SelectionChanged, AddressOf Me.m_DataSource_SelectionChanged
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.SuspendLayout()
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 131)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(512, 15)
        Me.HScrollBar1.TabIndex = 0
        Me.HScrollBar1.Visible = False
        Me.Controls.Add(Me.HScrollBar1)
        '
        'Super2d3dGraph
        '
        Me.Name = "Super2d3dGraph"
        Me.Size = New System.Drawing.Size(512, 368)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Maps the clicked menu caption to a chart style and applies it to the chart picked by
    ''' ContextMenu_SelectChart.
    ''' </summary>
    Private Sub ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        ' The lookup is by displayed text, so captions must be unique. With two equal captions,
        ' only the first one's style can ever be chosen.
        intIndex = System.Array.IndexOf(names, DirectCast(sender, MenuItem).Text)

        ' A caption not found in names gives -1 and leaves every chart unchanged.
        If intIndex >= 0 Then
            Dim i As Integer
            i = ContextMenu_SelectChart()
            ' m_Charts is a Collection of Object, so Style is resolved late at run time under
            ' Option Strict Off.
            m_Charts(i).Style = values(intIndex)
            ' A redraw is requested when auto refresh is off, or when the target is any chart
            ' after the first in the collection (index above 1).
            If (m_blnAutoRefresh = False) Or (i > 1) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same caption-to-value lookup as ContextMenu_Click, but it always applies to this control
    ''' rather than a selected chart.
    ''' </summary>
    Private Sub ContextMenu_BackgroundStyle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        intIndex = System.Array.IndexOf(backgroundStyles, DirectCast(sender, MenuItem).Text)

        ' An unknown caption gives -1 and leaves the background style unchanged.
        If intIndex >= 0 Then
            Me.BackStyle = backgroundStyles_Values(intIndex)
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the extra calculation from the clicked caption's position in additionalCalculations.
    ''' </summary>
    Private Sub ContextMenu_additionalCalculations_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        intIndex = System.Array.IndexOf(additionalCalculations, DirectCast(sender, MenuItem).Text)
        ' This reads additionalCalculations_Values at the caption's index, so both arrays must
        ' keep the same order and length.
        Calculation = additionalCalculations_Values(intIndex)


        ' Every handler below requests a redraw only when auto refresh is off.
        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Each color handler below seeds the dialog with the current color and writes only on OK.
    ''' Cancel leaves the setting unchanged.
    ''' </summary>
    Private Sub ContextMenu_BackGroundColor_Click(sender As Object, e As EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        ' FullOpen opens the dialog with the custom color section already expanded.
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.BackColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.BackColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub
    Private Sub ContextMenu_HotSpotBackColor_Click(sender As Object, e As EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = m_HotSpotBackColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.HotSpotBackColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_HotSpotColor_Click(sender As Object, e As EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = m_HotSpotColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.HotSpotColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips the current setting, so repeated clicks toggle hot spots on and off.
    ''' </summary>
    Private Sub ContextMenu_HotSpot_Click(sender As Object, e As EventArgs)
        Me.HotSpotsEnabled = Not Me.HotSpotsEnabled
        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Flips the current setting, so repeated clicks toggle the hot spot cross on and off.
    ''' </summary>
    Private Sub ContextMenu_HotSpotCross_Click(sender As Object, e As EventArgs)
        Me.HotSpotShowCross = Not Me.HotSpotShowCross
        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub
    ''' <summary>
    ''' Gives every series a random light color, one per entry in m_arrSeries.
    ''' </summary>
    Private Sub ContextMenu_RandomSeriesColors_Click(sender As Object, e As EventArgs)

        ' With zero series, the upper bound is -1, which declares an empty array and assigns no
        ' colors.
        Dim temp_array(m_arrSeries.Length - 1) As Color
        Dim i As Integer
        For i = 0 To temp_array.Length - 1
            ' Rnd() lies in [0, 1), so each channel falls between 127 and about 255 and the colors
            ' stay light. For example, Rnd() = 0.5 gives 191. The Double-to-Integer conversion is
            ' implicit under Option Strict Off.
            temp_array(i) = Color.FromArgb(Rnd() * 128 + 127, Rnd() * 128 + 127, Rnd() * 128 + 127)
        Next

        ' The whole array is assigned at once through SeriesColor, so its length equals the
        ' current series count.
        Me.SeriesColor = temp_array

        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_DatatableBackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.DataTableBackColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.DataTableBackColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_PrimaryColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.WallsBackColorPrincipal
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.WallsBackColorPrincipal = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub
    Private Sub ContextMenu_SecondaryColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.WallsBackColorSecondary
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.WallsBackColorSecondary = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ValuesBackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.ValuesBackColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.ValuesBackColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ValuesColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.ValuesColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.ValuesColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_LegendColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.m_LegendColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.LegendColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_LegendBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.m_LegendBackColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.LegendBackColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub
    Private Sub ContextMenu_YAxisColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.m_YAxisColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.YAxisColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ZAxisColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.m_ZAxisColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.ZAxisColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub


    Private Sub ContextMenu_SurfaceColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.m_YAxisColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            ' A new SolidBrush is created on each OK, and the chosen color becomes the surface
            ' brush.
            Me.SurfaceBrushStyle = New SolidBrush(cdiDialog.Color)
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub


End Class
