' Sets up the chart control and handles its right-click menu. The constructor registers the
' instance in m_Charts, and private handlers turn menu clicks into property changes. Chart style,
' background style and calculation picks are resolved through parallel arrays: the clicked caption
' is found by position in a caption array, and the same index selects the enum in the matching
' _Values array, so captions and values must stay in the same order. Every colour handler opens a
' ColorDialog seeded with the current colour and writes back only on OK. The text handlers prompt
' with InputBox in the language chosen by m_BultInDialogLanguage, and the long field list holds
' each setting's starting value.
Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl


#Region " Component Designer generated code "

    ''' <summary>
    ''' Runs the designer setup (white background, 512 by 368 size) and then registers the control,
    ''' so the first entry of m_Charts is this control itself.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        ' m_Charts is an instance field whose initializer runs right after MyBase.New, so the
        ' collection already exists here; each control starts with a collection holding only
        ' itself.
        m_Charts.Add(Me)
    End Sub


    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit dispose; the base class Dispose
        ' runs in both cases and must stay last.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    'Do not modify the following code using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'Super2DGraph
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Name = "Super2DGraph"
        Me.Size = New System.Drawing.Size(512, 368)

    End Sub

#End Region


    Public Event BeforeEndPaint As BeforeEndPaintEventHandler


    ''' <summary>
    ''' Maps a clicked chart-style caption to a STYLE2D3D value by its position in names, then
    ''' assigns it through the Style property.
    ''' </summary>
    Private Sub ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        ' IndexOf needs an exact, case-sensitive match against whichever array names currently
        ' refers to; while names is the English array, a Spanish caption gives -1.
        intIndex = Array.IndexOf(Of String)(names, CType(sender, MenuItem).Text)
        ' A -1 result leaves Style unchanged. For example, the caption "2D Lines" gives index 3,
        ' and values(3) is STYLE2D_LINE.
        If (intIndex >= 0) Then
            Style = values(intIndex)
        End If

    End Sub

    Private Sub ContextMenu_BackgroundStyle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        ' Same lookup against backgroundStyles: "Solid color" gives 0 and STYLEBACKGROUND_SOLID,
        ' while "Tubular fill" gives 3 and STYLEBACKGROUND_GRADIENT_TUBULAR.
        intIndex = Array.IndexOf(Of String)(backgroundStyles, CType(sender, MenuItem).Text)
        If (intIndex >= 0) Then
            BackStyle = backgroundStyles_Values(intIndex)
        End If

    End Sub

    Private Sub ContextMenu_additionalCalculations_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim intIndex As Integer
        ' There is no range check before the next line, so the caption must be an entry of the
        ' array additionalCalculations refers to; for example, "Maximum" gives index 3 and
        ' CALCULATION_TOP_LINE.
        intIndex = Array.IndexOf(Of String)(additionalCalculations, CType(sender, MenuItem).Text)

        Calculation = additionalCalculations_Values(intIndex)

    End Sub

    ''' <summary>
    ''' Seeding the dialog with the current BackColor means OK without a new pick keeps the same
    ''' colour. FullOpen shows the custom-colour panel at once.
    ''' </summary>
    Private Sub ContextMenu_BackGroundColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.BackColor
        ' Any result other than OK, such as Cancel or closing the window, returns without changing
        ' the colour.
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.BackColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_HotSpotBackColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        ' Seeds from the backing field but writes through the HotSpotBackColor property, so
        ' whatever the property setter does still runs when the colour changes.
        colordiaglog.Color = m_HotSpotBackColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.HotSpotBackColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_HotSpotColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = m_HotSpotColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.HotSpotColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_HotSpot_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Each click flips the current setting, so one menu item both turns hot spots on and turns
        ' them off.
        Me.HotSpotsEnabled = Not Me.HotSpotsEnabled
    End Sub

    Private Sub ContextMenu_DatatableBackgroundColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.DataTableBackColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.DataTableBackColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_PrimaryColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        ' Edits the main wall colour. Its default carries alpha 64, half the alpha of the
        ' secondary wall colour's default.
        colordiaglog.Color = Me.WallsBackColorPrincipal
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.WallsBackColorPrincipal = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_SecondaryColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.WallsBackColorSecondary
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.WallsBackColorSecondary = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_ValuesBackgroundColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.ValuesBackColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.ValuesBackColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_ValuesColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.ValuesColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.ValuesColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_LegendColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        ' Like the hot-spot handlers, this reads the backing field m_LegendColor and assigns
        ' through the LegendColor property.
        colordiaglog.Color = Me.m_LegendColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.LegendColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_LegendBackColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.m_LegendBackColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.LegendBackColor = colordiaglog.Color
    End Sub


    Private Sub ContextMenu_YAxisColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        ' Axis colours follow the same pattern: the dialog starts from the m_ field, and the
        ' result goes through the public property.
        colordiaglog.Color = Me.m_YAxisColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.YAxisColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_XAxisColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.m_XAxisColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.XAxisColor = colordiaglog.Color
    End Sub


    Private Sub ContextMenu_BorderColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim colordiaglog As ColorDialog = New ColorDialog()
        colordiaglog.FullOpen = True
        colordiaglog.Color = Me.BorderColor
        If Not colordiaglog.ShowDialog() = DialogResult.OK Then
            Return
        End If
        Me.BorderColor = colordiaglog.Color
    End Sub

    Private Sub ContextMenu_Quality_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Quality is chosen by the clicked caption's text, not by an index into a lookup array.
        Select Case CType(sender, MenuItem).Text
            ' Each case accepts both the English and the Spanish caption, so the handler works
            ' whichever menu language was built. Any other caption matches no case and leaves
            ' Quality as it was.
            Case "Best (slowest)", "Mejor (más lento)"
                Me.Quality = Drawing2D.SmoothingMode.HighQuality

            Case "High", "Alta"
                Me.Quality = Drawing2D.SmoothingMode.AntiAlias

            Case "Standard", "Normal"
                Me.Quality = Drawing2D.SmoothingMode.Default

            Case "Low (fastest)", "Baja (más rápido)"
                Me.Quality = Drawing2D.SmoothingMode.None

        End Select


    End Sub

    Private Sub ContextMenu_Title_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strTitle As String
        ' Any language value other than LANG_ENGLISH gets the Spanish prompt and caption.
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strTitle = InputBox("Enter title:", "Change chart's title", Me.Title)
        Else
            strTitle = InputBox("Introduzca el título:", "Cambiar el título de la gráfica", Me.Title)
        End If
        ' InputBox returns an empty string when cancelled, so cancelling and submitting an empty
        ' box both keep the existing title.
        If Not strTitle = "" Then
            ' Only the chart title is trimmed; the data-table and legend texts below are stored
            ' exactly as typed.
            Me.Title = Trim(strTitle)
        End If
    End Sub
    Private Sub ContextMenu_DataTable_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strTitle As String
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strTitle = InputBox("Enter datatable's title:", "Change datatable's title", Me.DataTableText)
        Else
            strTitle = InputBox("Introduzca el título de la tabla de datos:", "Cambiar el título de la tabla de datos", Me.DataTableText)
        End If
        ' As with the title, an empty result from Cancel or a blank entry leaves DataTableText
        ' unchanged.
        If Not strTitle = "" Then
            Me.DataTableText = strTitle
        End If
    End Sub

    Private Sub ContextMenu_Legend_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strTitle As String
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strTitle = InputBox("Enter legend's title:", "Change legend's title", Me.LegendText)
        Else
            strTitle = InputBox("Introduzca el título de la leyenda:", "Cambiar el título de la leyenda", Me.LegendText)
        End If
        ' An empty result leaves LegendText untouched; otherwise the text, including any
        ' surrounding spaces, becomes the new legend title.
        If Not strTitle = "" Then
            Me.LegendText = strTitle
        End If
    End Sub


    ' 2D graphs
    ' 1D array with descriptive names (recommended for, not longer than, comboboxes)...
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
    ''' Same length and order as names_English, because either array can serve as names and each
    ''' position must pick the same entry of values.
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
    ''' Field initializers run in declaration order, so names_English already exists here; names
    ''' then points at that same array rather than a copy.
    ''' </summary>
    Private names() As String = names_English
    ' ... and another 1D array that determines the style to use when
    ' the corresponding itemIndex in "names" is used.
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
        STYLE2D3D.STYLE3D_STACKED_COLUMN
        }


    ''' <summary>
    ''' Indexed in step with names and values. Most styles have 1; candlestick has 4, high-low-close
    ''' and bubble have 3, and high-low and scatter have 2.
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
        1'stacked column
    }



#Region "Calculations"
    ''' <summary>
    ''' Position i here names the calculation at position i of additionalCalculations_Values, so
    ''' inserting an entry means inserting into both arrays at the same index.
    ''' </summary>
    Private additionalCalculations_English() As String = New String() {
        "None",
        "Average",
        "Average (spline)",
        "Maximum",
        "Maximum (spline)",
        "Pareto"}
    ''' <summary>
    ''' Kept in the same order as the English list, so a Spanish caption at index i picks the same
    ''' calculation as the English one.
    ''' </summary>
    Private additionalCalculations_Spanish() As String = New String() {
        "Ninguno",
        "Media",
        "Media (spline)",
        "Maximo",
        "Maximo (spline)",
        "Pareto"}
    ''' <summary>
    ''' Declared after the English list, so this starts as a reference to that array; the click
    ''' handler's lookup matches only the captions of whatever array is referenced here.
    ''' </summary>
    Private additionalCalculations() As String = additionalCalculations_English
    ''' <summary>
    ''' The order must match both caption arrays: index 0 is CALCULATION_NONE, which is also the
    ''' default held in m_CalculationStyle.
    ''' </summary>
    Private additionalCalculations_Values() As CALCULATION = New CALCULATION() {
        CALCULATION.CALCULATION_NONE,
        CALCULATION.CALCULATION_AVERAGE,
        CALCULATION.CALCULATION_AVERAGE_SPLINE,
        CALCULATION.CALCULATION_TOP_LINE,
        CALCULATION.CALCULATION_TOP_SPLINE,
        CALCULATION.CALCULATION_PARETO
        }

#End Region

#Region "BackgroundStyle"

    ''' <summary>
    ''' Index i here pairs with backgroundStyles_Values(i). For example, "Gradient fill (inverted)"
    ''' at 2 selects STYLEBACKGROUND_GRADIENT_INVERTED.
    ''' </summary>
    Private backgroundStyles_English() As String = New String() {
        "Solid color",
        "Gradient fill",
        "Gradient fill (inverted)",
        "Tubular fill",
        "Tubular fill (inverted)"}
    ''' <summary>
    ''' Mirrors the English order so both languages resolve to the same STYLEBACKGROUND at each
    ''' index.
    ''' </summary>
    Private backgroundStyles_Spanish() As String = New String() {
        "Color sólido",
        "Gradiente",
        "Gradiente invertido",
        "Gradiente tubular",
        "Gradiente tubular invertido"}
    ''' <summary>
    ''' Starts as a reference to the English captions. The background-style click handler searches
    ''' this array, not the Spanish one.
    ''' </summary>
    Private backgroundStyles() As String = backgroundStyles_English
    ''' <summary>
    ''' Index 0, solid, is also the starting value of m_BackStyle.
    ''' </summary>
    Private backgroundStyles_Values() As STYLEBACKGROUND = New STYLEBACKGROUND() {
        STYLEBACKGROUND.STYLEBACKGROUND_SOLID,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_INVERTED,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR,
        STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR_INVERTED
        }


#End Region

    ''' <summary>
    ''' The default style is STYLE2D_BAR, which is entry 0 of values and matches the first caption,
    ''' "2D Bars".
    ''' </summary>
    Private m_lngStyle As STYLE2D3D = STYLE2D3D.STYLE2D_BAR
    Private m_strTitle As String = "Title"
    Private m_strLegendCaption As String = "Legend"
    ''' <summary>
    ''' Every default font here is Arial measured in points (GraphicsUnit.Point); titles use bold,
    ''' while legend, values and data-table text use regular.
    ''' </summary>
    Private m_LegendFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Private m_LegendColor As Color = Color.Black
    Private m_TitleFont As Font = New Font("Arial", 15, FontStyle.Bold, GraphicsUnit.Point)
    Private m_ValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Private m_ValuesColor As Color = Color.Black
    ''' <summary>
    ''' Alpha 255 makes the default value-caption background fully opaque.
    ''' </summary>
    Private m_ValuesBackColor As Color = Color.FromArgb(255, 192, 255, 255)
    Private m_TitleColor As Color = Color.Black
    Private m_lngNumDividersY As Long = 10
    Private m_blnShowDividerX As Boolean = False
    Private m_blnShowValues As Boolean = True
    Private m_BorderColor As Color = Color.Red
    Private m_BackColor As Color = Color.White
    Private m_BackStyle As STYLEBACKGROUND = STYLEBACKGROUND.STYLEBACKGROUND_SOLID
    Private m_blnShadow As Boolean = False
    Private m_blnLegend As Boolean = True
    Private m_blnDataTable As Boolean = True
    Private m_DataTableFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Private m_strDataTableCaption As String = "Data Table"
    Private m_DataTableColor As Color = Color.Black
    Private m_lngResolution As Integer = 72
    Private m_blnSolidColor As Boolean = False
    ''' <summary>
    ''' "N" is the standard .NET numeric format: a number with group separators and the culture's
    ''' default decimal places. The axis formats below use it too.
    ''' </summary>
    Private m_strValuesFormat As String = "N"
    Private m_ValuesStyle As STYLECAPTION = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE
    Private m_sngSlantX As Single = 30
    Private m_sngSlantY As Single = 30
    ''' <summary>
    ''' Starts at HighQuality, the setting the quality menu labels "Best (slowest)".
    ''' </summary>
    Private m_Quality As Drawing2D.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
    Private m_blnSurface As Boolean = True
    Private m_WallsStyle As STYLEWALLS = STYLEWALLS.STYLEWALLS_NOWALLS
    Private m_blnItemsLegend As Boolean = False
    Private m_blnAutoRefresh As Boolean = True
    Private m_blnXAxis As Boolean = False
    Private m_CalculationStyle As CALCULATION = CALCULATION.CALCULATION_NONE
    Private m_CalculationLineStyle As Pen = New Pen(Color.Blue, 3)
    Private m_ValuesLocationStyle As STYLECAPTIONLOCATION = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
    Private m_WallsBackStyle As STYLEWALLBACKGROUND = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS
    ''' <summary>
    ''' The wall colours share RGB but differ in alpha, 64 here against 128 for the secondary
    ''' colour, so the two can be told apart when drawn over each other.
    ''' </summary>
    Private m_WallsBackColorPrincipal As Color = Color.FromArgb(64, 148, 232, 255)
    Private m_WallsBackColorSecondary As Color = Color.FromArgb(128, 148, 232, 255)
    Private m_DataTableBackColor As Color = Color.White
    Private m_PointStyle As STYLEPOINT = STYLEPOINT.STYLEPOINT_CIRCLE
    Private m_PointSize As Integer = 4
    Private m_BubbleMaxRadius As Integer = 100
    Private m_blnLicenseActivated As Boolean = False
    Private m_blnXAxisLabelsRotated As Boolean = False
    Private m_blnYAxisLabelsRotated As Boolean = False
    Private m_blnMarkHighest As Boolean = False
    Private m_blnMarkLowest As Boolean = False
    Private m_YAxisNumericFormat As String = "N"
    Private m_YAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
    Private m_XAxisNumericFormat As String = "N"
    Private m_XAxisScaleMode As SCALEMODE = SCALEMODE.SCALEMODE_AUTOMATIC
    Private m_ValuesAlignment As StringAlignment = StringAlignment.Far
    Private m_YAxisTitle As String = ""
    Private m_YAxisTitleFont As Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point)
    Private m_XAxisTitle As String = ""
    Private m_XAxisTitleFont As Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point)
    Private m_LegendAlignment As STYLEALIGNMENT = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
    Private m_intDepth As Integer = 30
    Private m_blnShowPoints As Boolean = True
    Private m_intHoleSize As Integer = 40
    Private m_intThickness As Integer = 30
    Private m_blnAllowBuiltinDialog As Boolean = True
    ''' <summary>
    ''' Chooses between the English and Spanish InputBox prompts in the title, data-table and legend
    ''' handlers; it starts as English.
    ''' </summary>
    Private m_BultInDialogLanguage As LANGUAGE = LANGUAGE.LANG_ENGLISH
    Private m_strLicenseeInfo As String = ""
    Private m_YAxisValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Private m_XAxisValuesFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
    Private m_intMarginRight As Integer = 20
    Private m_intMarginLeft As Integer = 20
    Private m_intMarginTop As Integer = 20
    Private m_intMarginBottom As Integer = 20
    Private m_intXAxisHeight As Integer = 1000
    Private m_YAxisLocation As STYLEYAXISLOCATION = STYLEYAXISLOCATION.STYLEYAXISLOCATION_LEFT
    ''' <summary>
    ''' Created per instance and filled by the constructor with the control itself before any other
    ''' use shown here.
    ''' </summary>
    Private m_Charts As Collection = New Collection()
    ''' <summary>
    ''' The Y-axis width fields start at zero.
    ''' </summary>
    Private m_YAxisLeftWidth As Integer = 0
    Private m_YAxisRightWidth As Integer = 0
    Private m_YAxisCurrentWidth As Integer = 0
    Private m_blnCompositeMode As Boolean = False
    Private m_blnCompositing As Boolean = False
    Private m_YAxisColor As Color = Color.Black
    Private m_XAxisColor As Color = Color.Black
    Private m_LegendBackColor As Color = Color.White
    Private m_lngNumDividersX As Long = 0
    Private m_blnUltimateEdition As Boolean = False
    Private m_intShadowOffset As Integer = 5
    Private m_blnColoredShadows As Boolean = False
    Private m_blnShadowSmooth As Boolean = True
    Private m_blnShowDividersY As Boolean = True
    Private m_blnXAxisLabelsRotated90 As Boolean = False
    Private m_blnHotSpots As Boolean = False
    ''' <summary>
    ''' Alpha 220 makes the default hot-spot background slightly see-through, while m_HotSpotColor
    ''' below is fully opaque.
    ''' </summary>
    Private m_HotSpotBackColor As Color = Color.FromArgb(220, 255, 255, 64)
    Private m_HotSpotColor As Color = Color.FromArgb(255, 0, 0, 128)
    Private m_blnShowLegendInDatatable As Boolean = True
    Private _g As CustomGraphics = New CustomGraphics()

End Class
