' Holds the shared state and the built-in context-menu handlers of a Windows Forms chart control
' whose class is split across partial files. Parallel lookup tables pair each menu caption, in
' English or Spanish, with a chart style, calculation or background style by array position. The
' click handlers look up the clicked MenuItem's text in the active caption array to pick the
' matching value. The Friend fields hold the data, layout, colour, font, axis, zoom and selection
' settings read by the rest of the class. Colour handlers open a ColorDialog seeded with the
' current value, assign the result through a property, and redraw here only when automatic refresh
' is off.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing

<System.Drawing.ToolboxBitmap(GetType(Super2d3dGraph))>
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' Created by InitializeComponent at (0,131), 512 by 15 pixels and hidden. Anchor is None, so
    ''' resizing the control neither moves nor stretches it. Being WithEvents, its events can be
    ''' bound with Handles clauses elsewhere in the class.
    ''' </summary>
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Menu captions for chart styles. Entry i names the style at values(i), so this array and
    ''' values must keep the same order for their first 31 positions.
    ''' </summary>
    Private names_English() As String = New String() { _
    "2D Bars",
    "2D Stacked Bars (proportional)",
    "2D Stacked Bars (fixed)",
    "2D Lines",
    "2D Points",
    "2D Pie",
    "2D Stacked Area",
    "2D CandleStick",
    "2D High-Low-Close",
    "2D High-Low",
    "2D Splines",
    "2D Scatter",
    "2D Bubbles",
    "2D Pyramids",
    "2D Pictures",
    "2D Doughnut",
    "2D Cylinders",
    "2D Rounded Bars",
    "2D Horizontal Bars",
    "3D Stacked Bars",
    "3D Lines",
    "3D Stacked Area",
    "3D Columns",
    "3D Pie",
    "3D Doughnut",
    "3D Cylinders",
    "3D Splines",
    "3D Spline Area",
    "3D Spline Stacked Area",
    "3D Stacked Bar",
    "3D Stacked Columns"}

    ''' <summary>
    ''' Spanish captions with the same order and the same count (31) as the English list, so either
    ''' list can be assigned to names without breaking the index mapping into values.
    ''' </summary>
    Private names_Spanish() As String = New String() { _
        "2D Barras",
        "2D Barras apiladas (proporcional)",
        "2D Barras apiladas (fijo)",
        "2D Líneas",
        "2D Puntos",
        "2D Tarta",
        "2D Área acumulada",
        "2D CandleStick",
        "2D Máximo-Mínimo-Cierre",
        "2D Máximo-Mínimo",
        "2D Curvas",
        "2D Disperso",
        "2D Burbujas",
        "2D Pirámides",
        "2D Imágenes",
        "2D Doughnut",
        "2D Cilindros",
        "2D Barras redondeadas",
        "2D Barras horizontales",
        "3D Barras acumuladas",
        "3D Líneas",
        "3D Área acumulada",
        "3D Columnas",
        "3D Tarta",
        "3D Doughnut",
        "3D Cilindros",
        "3D Curvas",
        "3D Áreas curvas",
        "3D Áreas curvas acumuladas",
        "3D Barras apiladas",
        "3D Columnas apiladas"}

    ''' <summary>
    ''' The caption list in use, starting as English. ContextMenu_Click finds the clicked item with
    ''' Array.IndexOf, which is an exact, case-sensitive string match. Menu item texts must
    ''' therefore come from whichever list is assigned here; otherwise the lookup returns -1 and the
    ''' handler changes nothing.
    ''' </summary>
    Private names() As String = names_English

    ''' <summary>
    ''' Style values matched to captions by position. There are 48 entries: the first 31 line up
    ''' with names, and the remaining 17 have no caption, so the context menu can never reach them
    ''' through IndexOf. A style inserted anywhere but the end needs the same insert in both caption
    ''' lists and in chartDimensions.
    ''' </summary>
    Private values() As STYLE2D3D = New STYLE2D3D() {
        STYLE2D3D.STYLE2D_BAR,
        STYLE2D3D.STYLE2D_ACUM,
        STYLE2D3D.STYLE2D_ACUM_FIXED,
        STYLE2D3D.STYLE2D_LINE,
        STYLE2D3D.STYLE2D_POINT,
        STYLE2D3D.STYLE2D_PIE,
        STYLE2D3D.STYLE2D_STACKED_AREA,
        STYLE2D3D.STYLE2D_CANDLESTICK,
        STYLE2D3D.STYLE2D_HIGHLOWCLOSE,
        STYLE2D3D.STYLE2D_HIGHLOW,
        STYLE2D3D.STYLE2D_SPLINE,
        STYLE2D3D.STYLE2D_SCATTER,
        STYLE2D3D.STYLE2D_BUBBLE,
        STYLE2D3D.STYLE2D_PYRAMID,
        STYLE2D3D.STYLE2D_PICTURES,
        STYLE2D3D.STYLE2D_DOUGHNUT,
        STYLE2D3D.STYLE2D_CYLINDER,
        STYLE2D3D.STYLE2D_ROUNDED_BAR,
        STYLE2D3D.STYLE2D_HORIZONTAL_BAR,
        STYLE2D3D.STYLE3D_ACUM_BAR,
        STYLE2D3D.STYLE3D_LINE,
        STYLE2D3D.STYLE3D_STACKED_AREA,
        STYLE2D3D.STYLE3D_COLUMN,
        STYLE2D3D.STYLE3D_PIE,
        STYLE2D3D.STYLE3D_DOUGHNUT,
        STYLE2D3D.STYLE3D_CYLINDER,
        STYLE2D3D.STYLE3D_SPLINE,
        STYLE2D3D.STYLE3D_SPLINE_AREA,
        STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA,
        STYLE2D3D.STYLE3D_STACKED_BAR,
        STYLE2D3D.STYLE3D_STACKED_COLUMN,
        STYLE2D3D.STYLE2D_SPLINE_AREA, STYLE2D3D.STYLE2D_RADAR, STYLE2D3D.STYLE2D_TORNADO, STYLE2D3D.STYLE2D_GAUGE, STYLE2D3D.STYLE2D_GANTT,
        STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME,
        STYLE2D3D.STYLE3D_COLUMN_XYZ, STYLE2D3D.STYLE3D_XYZ_LINE, STYLE2D3D.STYLE3D_XYZ_SCATTER, STYLE2D3D.STYLE3D_XYZ_MESH, STYLE2D3D.STYLE3D_XYZ_SURFACE, STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
        }
    ''' <summary>
    ''' A number per style, parallel to values index by index, with 48 entries in each. Tracing
    ''' three cases: values(7), STYLE2D_CANDLESTICK, pairs with 4 here; values(35), STYLE2D_GANTT,
    ''' pairs with 3; values(39), STYLE2D_XY_SPLINE_DEV, pairs with 3. A new style needs an entry at
    ''' the same position it takes in values.
    ''' </summary>
    Private chartDimensions() As Integer = New Integer() {
        1, ' bars are 2d charts
        1, ' stacked bars are 2d charts
        1, ' stacked bars are 2d charts
        1, ' lines are 2d charts
        1, ' points are 2d charts
        1, ' pie is a 2d chart
        1, ' stacked area is a 2d chart
        4, ' candlestick is a 4d chart
        3, ' high-low-close is a 3d chart
        2, ' high-low is a 2d chart
        1, ' spline is a 2d chart
        2, ' scatter is a 2d chart
        3, ' bubble is a 3d chart
        1, ' pyramid is a 2d chart
        1, ' pictures is a 2d chart
        1, ' doughnut is a 2d chart
        1, ' cylinder is a 2d chart
        1, ' rounded bar is a 2d chart
        1, ' horizontal bar is a 2d chart
        1, ' 3d acum bar is a 2d chart
        1, ' 3d line is a 2d chart
        1, ' 3d acum area is a 1d chart
        1, ' 3d bar is a 1d chart
        1, ' 3d pie is a 1d chart
        1, ' 3d doughnut is a 1d chart
        1, ' 3d cilinder is a 1d chart
        1, ' 3d spline is a 1d chart
        1, ' 3d spline area is a 1d chart
        1, ' 3d spline stacked area is a 1d chart
        1, ' 3d stacked bar is a 1d chart
        1, 'stacked column
        1, 1, 1, 1, 3, ' styles with no menu caption: 2D spline area, radar, tornado, gauge, Gantt
        2, 2, 2, 3, 2, 2, ' XY, XY lines, XY spline, XY spline with deviation, XY date-time, XY lines date-time
        3, 3, 3, 3, 3, 3 ' XYZ styles
    }

    ''' <summary>
    ''' Captions for the overlay-calculation menu, matched by index to
    ''' additionalCalculations_Values.
    ''' </summary>
    Private additionalCalculations_English() As String = New String() {
        "None",
        "Average",
        "Average (spline)",
        "Maximum",
        "Maximum (spline)",
        "Pareto"}

    ''' <summary>
    ''' Spanish calculation captions in the same order. "Pareto" is spelled the same in both lists,
    ''' so it resolves to the same index either way.
    ''' </summary>
    Private additionalCalculations_Spanish() As String = New String() {
        "Ninguno",
        "Media",
        "Media (spline)",
        "Maximo",
        "Maximo (spline)",
        "Pareto"}
    ''' <summary>
    ''' The calculation caption list searched by ContextMenu_additionalCalculations_Click. It starts
    ''' as English.
    ''' </summary>
    Private additionalCalculations() As String = additionalCalculations_English
    ''' <summary>
    ''' Entry i is the calculation chosen when caption i is clicked. For example, "Maximum" at index
    ''' 3 maps to CALCULATION_TOP_LINE, and "Maximum (spline)" maps to CALCULATION_TOP_SPLINE.
    ''' </summary>
    Private additionalCalculations_Values() As CALCULATION = New CALCULATION() {
        CALCULATION.CALCULATION_NONE,
        CALCULATION.CALCULATION_AVERAGE,
        CALCULATION.CALCULATION_AVERAGE_SPLINE,
        CALCULATION.CALCULATION_TOP_LINE,
        CALCULATION.CALCULATION_TOP_SPLINE,
        CALCULATION.CALCULATION_PARETO
        }

    ''' <summary>
    ''' Background style captions, matched by index to backgroundStyles_Values.
    ''' </summary>
    Private backgroundStyles_English() As String = New String() {
        "Solid color",
        "Gradient fill",
        "Gradient fill (inverted)",
        "Tubular fill",
        "Tubular fill (inverted)"}

    Private backgroundStyles_Spanish() As String = New String() {
        "Color sólido",
        "Gradiente",
        "Gradiente invertido",
        "Gradiente tubular",
        "Gradiente tubular invertido"}
    ''' <summary>
    ''' The background caption list searched by ContextMenu_BackgroundStyle_Click. It starts as
    ''' English.
    ''' </summary>
    Private backgroundStyles() As String = backgroundStyles_English
    ''' <summary>
    ''' Five values, one per caption. For example, "Tubular fill (inverted)" at index 4 selects
    ''' STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED.
    ''' </summary>
    Private backgroundStyles_Values() As STYLEBACKGROUND = New STYLEBACKGROUND() {
        STYLEBACKGROUND.STYLEBACKGROUND_SOLID,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_INVERTED,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED
        }

    ''' <summary>
    ''' The current chart style. A new control starts as plain 2D bars.
    ''' </summary>
    Friend m_lngStyle As STYLE2D3D = STYLE2D3D.STYLE2D_BAR
    ''' <summary>
    ''' One ArrayList per series. ContextMenu_RandomSeriesColors_Click sizes its colour array from
    ''' this array's Length, so the array must be allocated before that handler runs.
    ''' </summary>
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
    Friend m_surfaceOwn As Bitmap
    Friend m_strTitle As String = "Title"
    Friend m_strLegendCaption As String = "Legend"
    Friend m_arrSeriesLegend() As String
    Friend m_arrItemsLegend() As String
    ''' <summary>
    ''' The default fonts are built in GraphicsUnit.Point, so their size in pixels depends on the
    ''' resolution of the surface they are drawn on.
    ''' </summary>
    Friend m_LegendFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Friend m_LegendColor As Color = Color.Black
    Friend m_TitleFont As Font = New Font("Arial", 15, FontStyle.Bold, GraphicsUnit.Point)
    Friend m_ValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Friend m_ValuesColor As Color = Color.Black
    ''' <summary>
    ''' Opaque light cyan: alpha 255, red 192, green and blue 255.
    ''' </summary>
    Friend m_ValuesBackColor As Color = Color.FromArgb(255, 192, 255, 255)
    Friend m_TitleColor As Color = Color.Black
    ''' <summary>
    ''' Ten Y-axis dividers by default. X dividers start at zero (m_lngNumDividersX), and X divider
    ''' lines start hidden.
    ''' </summary>
    Friend m_lngNumDividersY As Long = 10
    Friend m_blnShowDividersX As Boolean = False
    Friend m_lngNumX As Long
    Friend m_blnShowValues As Boolean = True
    Friend m_BorderColor As Color = Color.Red
    Friend m_BackColor As Color = Color.White
    Friend m_BackStyle As STYLEBACKGROUND = STYLEBACKGROUND.STYLEBACKGROUND_SOLID
    Friend m_blnShadow As Boolean = False
    Friend m_blnLegend As Boolean = True
    Friend m_blnDataTable As Boolean = True
    Friend m_DataTableFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Friend m_strDataTableCaption As String = "Data Table"
    Friend m_DataTableColor As Color = Color.Black
    Friend m_lngResolution As Integer = 72
    Friend m_blnSolidColor As Boolean = False
    Friend m_strValuesFormat As String = "N"
    Friend m_ValuesStyle As STYLECAPTION = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE
    Friend m_sngSlantX As Single = 30
    Friend m_sngSlantY As Single = 30
    Friend m_Quality As System.Drawing.Drawing2D.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
    Friend m_blnSurface As Boolean = True
    Friend m_WallsStyle As STYLEWALLS = STYLEWALLS.STYLEWALLS_NOWALLS
    Friend m_blnItemsLegend As Boolean = False
    Friend m_blnAutoRefresh As Boolean = True
    Friend m_blnXAxis As Boolean = False
    Friend m_arrCalculation() As Double
    Friend m_CalculationStyle As CALCULATION = CALCULATION.CALCULATION_NONE
    Friend m_CalculationLineStyle As Pen = New Pen(Color.Blue, 3)
    Friend m_ValuesLocationStyle As STYLECAPTIONLOCATION = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
    Friend m_WallsBackStyle As STYLEWALLBACKGROUND = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS
    ''' <summary>
    ''' Both wall colours share the same RGB and differ only in alpha. The principal colour uses 64
    ''' of 255 (about 25% opaque) and the secondary uses 128 (about 50%).
    ''' </summary>
    Friend m_WallsBackColorPrincipal As Color = Color.FromArgb(64, 148, 232, 255)
    Friend m_WallsBackColorSecondary As Color = Color.FromArgb(128, 148, 232, 255)
    Friend m_DataTableBackColor As Color = Color.White
    Friend m_PointStyle As STYLEPOINT = STYLEPOINT.STYLEPOINT_CIRCLE
    Friend m_PointSize As Integer = 4
    Friend m_BubbleMaxRadius As Integer = 100
    Friend m_LicenseActivated As Boolean = False
    Friend m_blnXAxisLabelsRotated As Boolean = False
    Friend m_blnYAxisLabelsRotated As Boolean = False
    Friend m_blnMarkHighest As Boolean = False
    Friend m_blnMarkLowest As Boolean = False
    Friend m_YAxisNumericFormat As String = "N"
    Friend m_YAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
    Friend m_YAxisScaleMinimum As Double
    Friend m_YAxisScaleMaximum As Double
    Friend m_XAxisNumericFormat As String = "N"
    Friend m_XAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
    Friend m_XAxisScaleMinimumNumeric As Double
    Friend m_XAxisScaleMaximumNumeric As Double
    Friend m_XAxisScaleMinimumDateTime As Date
    Friend m_XAxisScaleMaximumDateTime As Date
    Friend m_arrSeriesPictures() As Image
    Friend m_GridBackgroundImage As Image
    Friend m_GridBackgroundImageTransparency As Integer
    Friend m_arrItemsHighlight() As String
    Friend m_ValuesAlignment As StringAlignment = StringAlignment.Far
    Friend m_YAxisTitle As String = ""
    Friend m_YAxisTitleFont As Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point)
    Friend m_XAxisTitle As String = ""
    Friend m_XAxisTitleFont As Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point)
    Friend m_LegendAlignment As STYLEALIGNMENT = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
    Friend m_intDepth As Integer = 30
    Friend m_blnShowPoints As Boolean = True
    Friend m_intHoleSize As Integer = 40
    Friend m_sngThickness As Double = 30
    Friend m_blnAllowBuiltinDialog As Boolean = True
    Friend m_BultInDialogLanguage As LANGUAGE = LANGUAGE.LANG_ENGLISH
    Friend m_strLicenseeInfo As String = ""
    Friend m_YAxisValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Friend m_XAxisValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Friend m_intMarginRight As Integer = 20
    Friend m_intMarginLeft As Integer = 20
    Friend m_intMarginTop As Integer = 20
    Friend m_intMarginBottom As Integer = 20
    Friend m_intXAxisHeight As Integer = 1000
    Friend m_YAxisLocation As STYLEYAXISLOCATION = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT
    ''' <summary>
    ''' The charts this control works with. The constructor adds this control first, and a VB
    ''' Collection is 1-based, so item 1 is this control. ContextMenu_Click relies on that when it
    ''' treats an index above 1 as a different chart.
    ''' </summary>
    Friend m_Charts As Collection = New Collection()
    Friend m_YAxisLeftWidth As Integer = 0
    Friend m_YAxisRightWidth As Integer = 0
    Friend m_YAxisCurrentWidth As Integer = 0
    Friend m_blnCompositeMode As Boolean = False
    Friend m_blnCompositing As Boolean = False
    Friend m_rectChart As Rectangle
    Friend m_intLegendHeight As Integer
    Friend m_YAxisColor As Color = Color.Black
    Friend m_XAxisColor As Color = Color.Black
    Friend m_LegendBackColor As Color = Color.White
    Friend m_lngNumDividersX As Long = 0
    Friend m_intShadowOffset As Integer = 5
    Friend m_blnColoredShadows As Boolean = False
    Friend m_blnShadowSmooth As Boolean = True
    Friend m_blnShowDividersY As Boolean = True
    Friend m_blnXAxisLabelsRotated90 As Boolean = False
    Friend m_blnHotSpots As Boolean = False
    Friend m_vcc As ValueCaptionRenderer
    Friend m_caption As ValueCaption
    ''' <summary>
    ''' Alpha 220 of 255 leaves the hot-spot background slightly see-through.
    ''' </summary>
    Friend m_HotSpotBackColor As Color = Color.FromArgb(220, 255, 255, 64)
    Friend m_HotSpotColor As Color = Color.FromArgb(255, 0, 0, 128)
    Friend _g As CustomGraphics = New CustomGraphics()
    Friend m_blnShowLegendInDatatable As Boolean = True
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
    Friend m_HotSpotCrossLineStyle As New Pen(Color.Gray)
    Friend m_HotSpotDateTimeFormat As String = "d"
    Friend m_HotSpotNumericFormat As String = "N"
    ''' <summary>
    ''' The default surface brush reuses the walls' RGB at alpha 64. ContextMenu_SurfaceColor_Click
    ''' replaces it with a SolidBrush of the chosen colour.
    ''' </summary>
    Friend m_SurfaceBrushStyle As Brush = New SolidBrush(Color.FromArgb(64, 148, 232, 255))
    Friend m_GanttTodayLabel As String
    Friend m_GanttTodayDate As Date
    Friend m_DataTableHeight As Long
    Friend m_HotSpotToolTips() As ArrayList
    Friend m_ItemsColor() As List(Of Color)
    Friend m_blnPermisoEscrituraDisco As Boolean = True
    Friend m_blnItemsLegendSet As Boolean
    Friend m_GridLineStyle As New Pen(Color.LightGray)
    ''' <summary>
    ''' The bounds start at the most extreme finite doubles, so by default they exclude no finite
    ''' value.
    ''' </summary>
    Friend m_dblShowValuesMin As Double = Double.MinValue
    Friend m_dblShowValuesMax As Double = Double.MaxValue
    Friend m_PieBorderStyle As New Pen(Color.Transparent)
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
    ''' <summary>
    ''' Starts as NaN, which compares unequal to every number, itself included. Any equality test
    ''' against a real angle therefore fails until a value is stored here. The cosine and sine
    ''' fields beside it start at zero.
    ''' </summary>
    Private m_XYZ_YAngle_LastValue As Double = Double.NaN
    Private m_XYZ_cosYAngle As Double
    Private m_XYZ_sinYAngle As Double
    Private m_XYZ_XAngle_LastValue As Double = Double.NaN
    Private m_XYZ_cosXAngle As Double
    Private m_XYZ_sinXAngle As Double
    Private m_XYZ_ZAngle_LastValue As Double = Double.NaN
    Private m_XYZ_cosZAngle As Double
    Private m_XYZ_sinZAngle As Double
    Friend m_XAxisTickLength As Integer = 5
    Friend m_ZAxisTickLength As Integer = 5
    Friend m_dblSeriesMaxZAcum As Double
    Friend m_dblSeriesMinZAcum As Double
    Friend m_dblSeriesRangeZAcum As Double
    Friend m_dblSeriesMiddleZAcum As Double
    Friend m_lngNumDividersZ As Long
    Friend m_ZAxisNumericFormat As String
    Friend m_ZAxisValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Friend m_ZAxisColor As Color = Color.Black
    Friend m_ZAxisTitle As String
    Friend m_ValuesCaptions() As String = New String() {}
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
    Friend m_HotSpotOutlineEnabled As Boolean = True
    Friend m_HotSpotOutlineStyle As New Pen(Color.Black, 2)
    Friend m_ItemsSelected As New ArrayList
    Friend m_MouseLastY As Integer
    Friend m_MouseLastX As Integer
    Friend m_SurfaceWireOnly As Boolean
    Friend m_DataSourceMode As DATASOURCE_SCHEME
    ''' <summary>
    ''' WithEvents grid. Dispose detaches its CellValueChanged and SelectionChanged handlers
    ''' explicitly.
    ''' </summary>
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
    Friend m_arrSurfaceGradientColors As New List(Of Color)
    Friend m_XAxisDirection As Integer = 1
    Friend m_YAxisDirection As Integer = 1
    Friend m_ZAxisDirection As Integer = 1
    Private m_XAxisStart As Double
    Private m_YAxisStart As Double
    Private m_ZAxisStart As Double
    Friend m_XAxisRotationEnabled As Boolean
    Friend m_YAxisRotationEnabled As Boolean
    Private m_blnHasDragged As Object
    Private m_blnSelectionClearOnMouseClick As Boolean = True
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
    Friend m_HotSpotLabelEnabled As Boolean = True
    Friend m_AdditionalMarkersManager As AdditionalMarkersManager
    Private m_arrDblSeries()()() As Double
    Private m_blnComputedDoublesValid As Boolean
    Private m_blnDirtyParameters As Boolean
    Private m_valuesFormattedDict As New Dictionary(Of Integer, String)
    Private m_penBlack As New Pen(Color.Black)
    Private m_brushBlack As New SolidBrush(Color.Black)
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
    Public Event BeforeEndPaint As BeforeEndPaintEventHandler

    Private m_arrLegendCaptions() As String
    Private m_arrLegendColors() As Brush
    Protected gp As System.Drawing.Drawing2D.GraphicsPath

    ''' <summary>
    ''' Win32 GDI import: BitBlt copies a block of pixels from one device context to another using
    ''' the raster operation in dwRop.
    ''' </summary>
    Public Declare Auto Function BitBlt Lib "GDI32.DLL" Alias "BitBlt" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    ''' <summary>
    ''' Win32 GDI import: SelectObject places a GDI object into a device context and returns the
    ''' object it replaced.
    ''' </summary>
    Public Declare Auto Function SelectObject Lib "gdi32" Alias "SelectObject" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    ''' <summary>
    ''' Win32 GDI import: DeleteObject frees a GDI handle and returns False on failure.
    ''' </summary>
    Public Declare Auto Function DeleteObject Lib "gdi32.dll" Alias "DeleteObject" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' The designer layout must be built before anything else touches the control.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        ' This makes the control item 1 of its own chart collection, which ContextMenu_Click's "i
        ' > 1" test depends on.
        m_Charts.Add(Me)
    End Sub

    ''' <summary>
    ''' Managed cleanup runs only when disposing is True. MyBase.Dispose runs on both paths.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' An event publisher keeps references to its subscribers. Removing these handlers
            ' stops the grid, which may outlive the control, from holding this control or calling
            ' into it after disposal.
            If Not m_DataSource Is Nothing Then
                RemoveHandler m_DataSource.CellValueChanged, AddressOf Me.m_DataSource_CellValueChanged
                RemoveHandler m_DataSource.SelectionChanged, AddressOf Me.m_DataSource_SelectionChanged
            End If
            ' components stays Nothing unless the designer added components to it, hence the
            ' check.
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
    ''' Maps the clicked menu caption to a style and applies it to the chart chosen by
    ''' ContextMenu_SelectChart. A caption missing from names leaves every chart unchanged.
    ''' </summary>
    Private Sub ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        intIndex = System.Array.IndexOf(names, DirectCast(sender, MenuItem).Text)

        If intIndex >= 0 Then
            Dim i As Integer
            i = ContextMenu_SelectChart()
            ' m_Charts returns Object, so setting Style here is a late-bound call, which Option
            ' Strict Off permits.
            m_Charts(i).Style = values(intIndex)
            ' If the style went to another chart (i > 1), this control is redrawn even when
            ' automatic refresh is on. With i = 1 and automatic refresh on, this handler issues no
            ' redraw itself.
            If (m_blnAutoRefresh = False) Or (i > 1) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lookup pattern as ContextMenu_Click, but it always targets this control through the
    ''' BackStyle property.
    ''' </summary>
    Private Sub ContextMenu_BackgroundStyle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        intIndex = System.Array.IndexOf(backgroundStyles, DirectCast(sender, MenuItem).Text)

        If intIndex >= 0 Then
            Me.BackStyle = backgroundStyles_Values(intIndex)
            ' The explicit redraw happens only with automatic refresh off. With it on, this
            ' handler issues none itself.
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the overlay calculation whose caption matches the clicked item, by position in
    ''' additionalCalculations_Values.
    ''' </summary>
    Private Sub ContextMenu_additionalCalculations_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        intIndex = System.Array.IndexOf(additionalCalculations, DirectCast(sender, MenuItem).Text)
        ' The result is assigned through the Calculation property rather than m_CalculationStyle,
        ' so any work done by the property setter runs as well.
        Calculation = additionalCalculations_Values(intIndex)


        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Seeds the dialog from the BackColor property, and only a DialogResult.OK writes the new
    ''' colour back. Cancel leaves everything unchanged.
    ''' </summary>
    Private Sub ContextMenu_BackGroundColor_Click(sender As Object, e As EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        cdiDialog.Color = Me.BackColor
        If cdiDialog.ShowDialog = DialogResult.OK Then
            Me.BackColor = cdiDialog.Color
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Seeds the dialog from the m_HotSpotBackColor field but writes through the HotSpotBackColor
    ''' property.
    ''' </summary>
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

    ''' <summary>
    ''' Same pattern for the hot-spot text colour: the dialog reads the field and the result goes
    ''' through HotSpotColor.
    ''' </summary>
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
    ''' Flips hot spots on or off through the property, so each click reverses the previous one.
    ''' </summary>
    Private Sub ContextMenu_HotSpot_Click(sender As Object, e As EventArgs)
        Me.HotSpotsEnabled = Not Me.HotSpotsEnabled
        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Toggles the hot-spot cross through HotSpotShowCross. Two clicks restore the original state.
    ''' </summary>
    Private Sub ContextMenu_HotSpotCross_Click(sender As Object, e As EventArgs)
        Me.HotSpotShowCross = Not Me.HotSpotShowCross
        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub
    ''' <summary>
    ''' Gives every series a random light colour.
    ''' </summary>
    Private Sub ContextMenu_RandomSeriesColors_Click(sender As Object, e As EventArgs)

        ' One colour per series. m_arrSeries must be non-null for its Length to be read.
        Dim temp_array(m_arrSeries.Length - 1) As Color
        Dim i As Integer
        For i = 0 To temp_array.Length - 1
            ' Rnd returns a Single in [0, 1), so each channel is 127 up to just under 255, and
            ' Option Strict Off rounds it to an Integer. For example, Rnd = 0.5 gives 191, and
            ' 0.999 gives 254.87, which rounds to 255. No channel drops below 127, so the colours
            ' stay light, and with no alpha given they are opaque.
            temp_array(i) = Color.FromArgb(Rnd() * 128 + 127, Rnd() * 128 + 127, Rnd() * 128 + 127)
        Next

        ' Assigning a whole new array through SeriesColor replaces all series colours at once.
        Me.SeriesColor = temp_array

        If (m_blnAutoRefresh = False) Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Data table background: the dialog reads and writes the DataTableBackColor property.
    ''' </summary>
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

    ''' <summary>
    ''' Edits the principal wall colour, starting from WallsBackColorPrincipal.
    ''' </summary>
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
    ''' <summary>
    ''' Edits the secondary wall colour, starting from WallsBackColorSecondary.
    ''' </summary>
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

    ''' <summary>
    ''' Edits the background of value captions through ValuesBackColor.
    ''' </summary>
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

    ''' <summary>
    ''' Edits the text colour of value captions through ValuesColor.
    ''' </summary>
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

    ''' <summary>
    ''' Seeds the dialog from the m_LegendColor field, but stores the result through LegendColor.
    ''' </summary>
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

    ''' <summary>
    ''' Seeds the dialog from m_LegendBackColor, and stores the result through LegendBackColor.
    ''' </summary>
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
    ''' <summary>
    ''' Y-axis colour: reads the m_YAxisColor field and writes through YAxisColor.
    ''' </summary>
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

    ''' <summary>
    ''' Z-axis colour: reads the m_ZAxisColor field and writes through ZAxisColor.
    ''' </summary>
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


    ''' <summary>
    ''' Replaces the surface brush with a solid brush of the chosen colour.
    ''' </summary>
    Private Sub ContextMenu_SurfaceColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cdiDialog As ColorDialog
        cdiDialog = New ColorDialog
        cdiDialog.FullOpen = True
        ' Only a SolidBrush exposes a single colour to seed the dialog. For any other brush type,
        ' the dialog opens with its own default colour.
        If TypeOf Me.m_SurfaceBrushStyle Is SolidBrush Then
            cdiDialog.Color = DirectCast(Me.m_SurfaceBrushStyle, SolidBrush).Color
        End If
        If cdiDialog.ShowDialog = DialogResult.OK Then
            ' A new SolidBrush is always assigned, so choosing OK turns any non-solid surface
            ' brush into a solid one.
            Me.SurfaceBrushStyle = New SolidBrush(cdiDialog.Color)
            If (m_blnAutoRefresh = False) Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub


End Class
