' Exports the control's rendered chart as a single-page PDF (PDFsharp) returned as a byte array,
' and exposes most of the chart's settings as properties. The two public PDF entry points both go
' through m_CreatePDF, which scales the bitmap to the page and draws it. The property setters
' share one pattern: store the backing field, mark or recalculate derived state when needed, then
' call m_RefreshGraph so the new value shows. Scale-related setters must clear
' m_blnComputedDoublesValid and run m_DoCalc before refreshing. Array-valued settings also set
' m_blnDirtyParameters.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable


#Region "Internal methods to create PDF"
    ''' <summary>
    ''' Fits Image onto one page while keeping its aspect ratio. The width first fills the page
    ''' minus two margins (never below 100 points), and the height follows from the ratio. If that
    ''' height does not fit, the height is clamped and the width shrinks to match. Worked portrait
    ''' example on a 595 x 842 point page, margin 20, image 800x600: width_ = 555, height_ =
    ''' 600*555/800 = 416 after Integer rounding, which fits under 802, so the image is drawn at
    ''' (20, 20) size 555x416. With center = True it is drawn at top 421 - 208 = 213.
    ''' </summary>
    Private Function m_CreatePDF(ByVal Image As Image, ByVal orientation As STYLE_ORIENTATION, ByVal margin As Integer, ByVal center As Boolean) As Byte()

        'Creazione di un nuovo documento
        Dim document As New PdfSharp.Pdf.PdfDocument()
        ' Integer targets: each Double expression assigned below is rounded when stored, so sizes
        ' and positions are whole points.
        Dim width_ As Integer
        Dim height_ As Integer
        Dim margin_ As Integer
        'Creazione della pagina
        Dim page As PdfSharp.Pdf.PdfPage = document.AddPage()

        ' PDFsharp's core build has no FromGdiPlusImage: the image goes in as a PNG stream.
        Dim imageStream As New System.IO.MemoryStream()
        ' Saved to PNG here so that XImage.FromStream can read the bitmap back.
        Image.Save(imageStream, System.Drawing.Imaging.ImageFormat.Png)
        Dim xImage As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(imageStream)
        Dim gfxPdf As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page)

        ' Offset along the axis across the image's short side: the page top in portrait, the
        ' rotated axis in landscape. It is either the margin or a centring offset.
        Dim left As Integer


        ' Landscape does not swap the page size. It rotates the drawing instead, so the image's
        ' width runs along the page height and its height along the page width.
        If orientation = STYLE_ORIENTATION.ORIENTATION_LANDSCAPE Then
            ' The origin is moved to the right edge, then rotated 90 degrees, so drawing x now
            ' runs down the page and drawing y runs leftwards across it.
            gfxPdf.TranslateTransform(page.Width, 0)
            gfxPdf.RotateTransform(90)
            ' margin_ is the offset along the image's long side. It starts equal to margin and is
            ' replaced by a centring offset when the height has to be clamped.
            margin_ = margin
            'calculation of width considering proprtions
            width_ = Math.Max(page.Height.Point - margin_ * 2, 100)
            'calculation of height considering proprtions
            height_ = Image.Height * width_ / Image.Width
            'if height too big then adapt width again and center graph horizontally
            If (height_) > page.Width.Point - (margin * 2) Then
                ' The clamp makes height_ equal to the available page width. Width_ is then
                ' rescaled from the image ratio so the picture is not stretched.
                height_ = page.Width.Point - (margin * 2)
                ' After this recomputation width_ is smaller than the page height allows, which is
                ' why margin_ is recentred on the next step.
                width_ = Image.Width * height_ / Image.Height
                ' Vertical alignment adjustment
                margin_ = page.Height.Point / 2 - width_ / 2
            End If

            'translation of margin ordinate	
            If center Or height_ > page.Width.Point - (margin * 2) Then
                ' Integer division on both halves. Example: page width 595, height_ 300 gives 297
                ' - 150 = 147.
                left = page.Width.Point \ 2 - height_ \ 2
            Else
                ' Not centred: the image sits one margin from the edge.
                left = margin
            End If
            'necessary placement on landscape
            gfxPdf.DrawImage(xImage, margin_, left, width_, height_)
        Else

            ' Portrait path: same arithmetic as the landscape branch, with page width and height
            ' used directly and no rotation.
            margin_ = margin
            'calculation of width considering proprtions
            width_ = Math.Max(page.Width.Point - margin_ * 2, 100)

            'calculation of height considering proprtions
            height_ = Image.Height * width_ / Image.Width
            'if height too big then adapt width again and center graph horizontally
            If (height_) > page.Height.Point - (margin * 2) Then
                ' Worked tall example on a 595 x 842 page, margin 20, image 400x1000. Height_
                ' would be 1000*555/400 = 1388, which exceeds 802, so it becomes 802. Width_
                ' becomes 400*802/1000 = 321, and margin_ becomes 297.5 - 160.5 = 137.
                height_ = page.Height.Point - (margin * 2)
                width_ = Image.Width * height_ / Image.Height
                ' Vertical alignment adjustment
                margin_ = page.Width.Point / 2 - width_ / 2
            End If

            ' After clamping, height_ equals the limit rather than exceeding it, so in practice
            ' this test only matters when center is True. Centring a clamped image gives 421 - 401
            ' = 20, the same as the margin.
            If center Or height_ > page.Height.Point - (margin * 2) Then
                ' Vertical centring: half the page height minus half the image height, both by
                ' integer division.
                left = page.Height.Point \ 2 - height_ \ 2
            Else
                left = margin
            End If

            ' margin_ is the x position and left is the y position. Width_ and height_ are the
            ' drawn size in points.
            gfxPdf.DrawImage(xImage, margin_, left, width_, height_)
        End If

        'The Save method of PdfDocument can accept as parameter a stream or a string
        'with the path of the file to be saved
        'in this case instead we pass a stream to create the PdfResult
        Dim stream As New IO.MemoryStream()
        ' The whole document is written into memory. No file is touched.
        document.Save(stream)
        ' ToArray copies the buffer contents, so the returned bytes do not depend on the stream
        ' afterwards.
        Dim PdfWeb As Byte() = stream.ToArray()
        stream = Nothing
        Return PdfWeb
    End Function
    ''' <summary>
    ''' Builds a report page: the chart plus its data table and legend, always portrait and never
    ''' centred. All changes are made on a clone, not on Me.
    ''' </summary>
    Public Function CreatePDF_ReportSheet(ByVal margin As Integer) As Byte()
        'Grafic card with table clone
        Dim GraphToPrint As Super2d3dGraph = Me.Clone
        ' The Finally block disposes the clone even when rendering or PDF creation throws.
        Try
        With GraphToPrint
            ' AutoRefresh is switched off before the other settings, and RefreshChart is then
            ' called explicitly at the two points where a render is needed.
            .AutoRefresh = False
            .ShowDataTable = True
            .ShowLegend = True
            .LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
            ' The first render is needed so DataTableHeight has a value for the resize below.
            .RefreshChart()
            ' The control grows by the table height plus 50 pixels of spacing, so the table fits
            ' below the plot instead of squeezing it.
            .Height = .Height + .DataTableHeight + 50
            ' The second render produces the final bitmap at the enlarged size. That bitmap is
            ' what Image returns next.
            .RefreshChart()

            ' The Return runs inside the Try, so the Finally still disposes the clone after the
            ' PDF bytes are built.
            Return m_CreatePDF(GraphToPrint.Image, STYLE_ORIENTATION.ORIENTATION_PORTRAIT, margin, False)
        End With
        Finally
            GraphToPrint.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Exports the control's current Image as it stands. Nothing is re-rendered first, so the
    ''' caller must make sure the chart is up to date.
    ''' </summary>
    Public Function CreatePDF(ByVal orientation As STYLE_ORIENTATION, ByVal margin As Integer, ByVal center As Boolean) As Byte()
        Return m_CreatePDF(Me.Image, orientation, margin, center)
    End Function
#End Region

#Region "Charts collection management"
    Public Function ChartCount() As Integer
        Return Me.m_Charts.Count
    End Function
    Public Sub ChartAddNew()
        ' Adds a new graph created with default settings to this control's chart collection.
        Me.ChartAdd(New Super2d3dGraph)
    End Sub
    Friend ReadOnly Property ItemsSelected() As ArrayList
        Get
            Return Me.m_ItemsSelected
        End Get
    End Property

    Public Sub ChartAdd(ByVal oChart As Super2d3dGraph)
        Me.m_Charts.Add(oChart)
    End Sub
    Public Function ChartItem(ByVal index As Integer) As Super2d3dGraph
        Return m_Charts(index)
    End Function
    Public Sub ChartRemove(ByVal index As Integer)
        If index > 1 Then
            Me.m_Charts.Remove(index)
        End If
    End Sub

#End Region


#Region "Properties regarding axes"
    ''' <summary>
    ''' Each setter in this region stores its value and redraws at once, unless its own comment says
    ''' otherwise.
    ''' </summary>
    Public Property YAxisLocation() As STYLEYAXISLOCATION
        Get
            Return Me.m_YAxisLocation
        End Get
        Set(ByVal Value As STYLEYAXISLOCATION)
            Me.m_YAxisLocation = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisHeight() As Integer
        Get
            Return Me.m_intXAxisHeight
        End Get
        Set(ByVal Value As Integer)
            Me.m_intXAxisHeight = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property YAxisValuesFont() As System.Drawing.Font
        Get
            Return Me.m_YAxisValuesFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            Me.m_YAxisValuesFont = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Changing the Y values also reruns m_DoCalc before redrawing, so the computed ranges follow
    ''' the new data. The X values setter below only redraws.
    ''' </summary>
    Public Property YAxisValues() As Double()
        Get
            Return Me.m_YAxisValues
        End Get
        Set(ByVal Value As Double())
            Me.m_YAxisValues = Value
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisValuesFont() As System.Drawing.Font
        Get
            Return Me.m_XAxisValuesFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            Me.m_XAxisValuesFont = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisValues() As Double()
        Get
            Return Me.m_XAxisValues
        End Get
        Set(ByVal Value As Double())
            Me.m_XAxisValues = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Only -1 or 1 is accepted. Any other value is silently ignored, and no redraw is triggered
    ''' even for a valid value.
    ''' </summary>
    Public Property XAxisDirection() As Integer
        Get
            Return Me.m_XAxisDirection
        End Get
        Set(ByVal Value As Integer)
            If Value = -1 Or Value = 1 Then
                Me.m_XAxisDirection = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' The value is assigned through the property name, the VB way of setting a Get's return value.
    ''' </summary>
    Public Property XAxisLabelsDockToChart() As Boolean
        Get
            XAxisLabelsDockToChart = Me.m_XAxisLabelsDockToChart
        End Get
        Set(ByVal Value As Boolean)
            Me.m_XAxisLabelsDockToChart = Value
            Me.m_RefreshGraph()
        End Set
    End Property


    ''' <summary>
    ''' Same rule as XAxisDirection: only -1 or 1 is stored, and nothing is redrawn.
    ''' </summary>
    Public Property YAxisDirection() As Integer
        Get
            Return Me.m_YAxisDirection
        End Get
        Set(ByVal Value As Integer)
            If Value = -1 Or Value = 1 Then
                Me.m_YAxisDirection = Value
            End If
        End Set
    End Property
    Public Property ZAxisLabelsDockToChart() As Boolean
        Get
            ZAxisLabelsDockToChart = Me.m_ZAxisLabelsDockToChart
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ZAxisLabelsDockToChart = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Same -1/1 filter as the other axis directions, with no redraw.
    ''' </summary>
    Public Property ZAxisDirection() As Integer
        Get
            Return Me.m_ZAxisDirection
        End Get
        Set(ByVal Value As Integer)
            If Value = -1 Or Value = 1 Then
                Me.m_ZAxisDirection = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the flag is stored. It takes effect at the next redraw triggered elsewhere.
    ''' </summary>
    Public Property YAxisRotationEnabled() As Boolean
        Get
            Return Me.m_YAxisRotationEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_YAxisRotationEnabled = Value
        End Set
    End Property
    Public Property XAxisRotationEnabled() As Boolean
        Get
            Return Me.m_XAxisRotationEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_XAxisRotationEnabled = Value
        End Set
    End Property
#End Region

#Region "Properties regarding Item's borders"
    ''' <summary>
    ''' Reports how many values make up one data point. For a chart with no series array, the count
    ''' is looked up by chart style. Otherwise it is read from the first point of the first series:
    ''' 1 for a scalar point, or the inner array's length (a point given as {x, y, z} yields 3).
    ''' </summary>
    Public ReadOnly Property SeriesDimensions() As Integer
        Get
            Try
                ' values and chartDimensions are parallel tables. The position of the current
                ' style in values selects the matching entry in chartDimensions.
                If Not IsArray(Me.m_arrSeries) Then
                    ' Qui gestisce le barre
                    For i As Integer = 1 To values.Length
                        If values(i - 1) = Me.m_lngStyle Then
                            Return chartDimensions(i - 1)
                        End If
                    Next
                    ' A style missing from values gives 0, the same value the Catch returns for
                    ' any failure.
                    Return 0 ' Undefined or not recognized
                Else
                    ' An empty first series means the dimension cannot be known, so 0 is returned.
                    If Me.m_arrSeries(0) Is Nothing Then
                        Return 0
                    End If
                    If Not IsArray(Me.m_arrSeries(0)(0)) Then
                        Return 1
                    Else
                        ' Late-bound length of the first point's array. Every series is assumed to
                        ' share the first point's shape.
                        Return Me.m_arrSeries(0)(0).length
                    End If
                End If
            Catch
                ' Any exception during the inspection, such as an empty array or an out-of-range
                ' index, is reported as 0 instead of being thrown.
                Return 0
            End Try
        End Get
    End Property

    Public Property SeriesBorderStyle() As Pen()
        Get
            Return Me.m_arrSeriesBorderStyle
        End Get
        Set(ByVal Value As Pen())
            Me.m_arrSeriesBorderStyle = Value
            ' Per-series array settings mark the parameters dirty before redrawing, unlike the
            ' scalar settings.
            Me.m_blnDirtyParameters = True
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region


#Region "Licensing and other dialog/language stuff"
    Public Property BuiltinDialogAllowed() As Boolean
        Get
            Return Me.m_blnAllowBuiltinDialog
        End Get
        Set(ByVal Value As Boolean)
            ' Allowing the dialog rebuilds the context menu, and disallowing it removes the menu
            ' entirely. The language setter relies on this flag so it does not restore a removed
            ' menu.
            Me.m_blnAllowBuiltinDialog = Value
            If Me.m_blnAllowBuiltinDialog Then
                Me.m_RefreshContextualMenu()
            Else
                Me.ContextMenu = Nothing
            End If
        End Set
    End Property

    Public Property BuiltinDialogLanguage() As LANGUAGE
        Get
            Return m_BultInDialogLanguage
        End Get
        Set(ByVal value As LANGUAGE)
            ' The stored language is updated even for values the Select below does not handle. In
            ' that case the label tables keep their previous contents.
            Me.m_BultInDialogLanguage = value

            ' Swaps the text tables used for menu and dialog captions, so a language change needs
            ' the menu rebuilt below.
            Select Case value
                Case LANGUAGE.LANG_ENGLISH
                    names = names_English
                    additionalCalculations = additionalCalculations_English
                    backgroundStyles = backgroundStyles_English
                Case LANGUAGE.LANG_SPANISH
                    names = names_Spanish
                    additionalCalculations = additionalCalculations_Spanish
                    backgroundStyles = backgroundStyles_Spanish
            End Select
            ' The menu is rebuilt only while the dialog is allowed, so changing the language
            ' cannot bring back a menu that BuiltinDialogAllowed removed.
            If m_blnAllowBuiltinDialog Then
                Me.m_RefreshContextualMenu()
            End If
        End Set
    End Property


#End Region


#Region "Additional markers management"
    ''' <summary>
    ''' Created lazily on first access and kept, so every later access returns the same manager
    ''' bound to this control.
    ''' </summary>
    Public ReadOnly Property AdditionalMarkersManager() As AdditionalMarkersManager
        Get
            If m_AdditionalMarkersManager Is Nothing Then
                m_AdditionalMarkersManager = New AdditionalMarkersManager(Me)
            End If
            Return m_AdditionalMarkersManager
        End Get
    End Property
#End Region


#Region "Other properties for specific chart types"
    ''' <summary>
    ''' Interprets Thickness in two ways. Values above 1 are an absolute size, and values up to 1
    ''' are a fraction of maxWidth. Example: with maxWidth 40, Thickness 0.5 gives 20, Thickness 12
    ''' gives 12, and Thickness 1 gives the full 40.
    ''' </summary>
    Private ReadOnly Property m_sngCalcThickness(ByVal maxWidth As Double) As Double
        Get
            If Me.m_sngThickness > 1 Then
                Return Me.m_sngThickness
            Else
                Return maxWidth * Me.m_sngThickness
            End If
        End Get
    End Property
    Public Property Thickness() As Double
        Get
            Return Me.m_sngThickness
        End Get
        Set(ByVal Value As Double)
            Me.m_sngThickness = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property SeriesGap() As Double
        Get
            Return Me.m_sngSeriesGap
        End Get
        Set(ByVal Value As Double)
            Me.m_sngSeriesGap = Value
            Me.m_RefreshGraph()
        End Set
    End Property

    ''' <summary>
    ''' Clamped to 5..95 before storing: 0 becomes 5 and 120 becomes 95.
    ''' </summary>
    Public Property HoleSize() As Integer
        Get
            Return Me.m_intHoleSize
        End Get
        Set(ByVal Value As Integer)
            ' Math.Max applies the lower bound first, then Math.Min the upper bound, so any
            ' Integer ends up inside the range.
            Me.m_intHoleSize = Math.Min(Math.Max(Value, 5), 95)
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ShowPoints() As Boolean
        Get
            Return Me.m_blnShowPoints
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnShowPoints = Value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Legend and items captions placement"
    Public Property LegendAlignment() As STYLEALIGNMENT
        Get
            Return Me.m_LegendAlignment
        End Get
        Set(ByVal Value As STYLEALIGNMENT)
            Me.m_LegendAlignment = Value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Axis titles"
    Public Property YAxisTitle() As String
        Get
            Return Me.m_YAxisTitle
        End Get
        Set(ByVal Value As String)
            Me.m_YAxisTitle = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property YAxisTitleFont() As Font
        Get
            Return Me.m_YAxisTitleFont
        End Get
        Set(ByVal Value As Font)
            Me.m_YAxisTitleFont = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisTitle() As String
        Get
            Return Me.m_XAxisTitle
        End Get
        Set(ByVal Value As String)
            Me.m_XAxisTitle = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisTitleFont() As Font
        Get
            Return Me.m_XAxisTitleFont
        End Get
        Set(ByVal Value As Font)
            Me.m_XAxisTitleFont = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ZAxisTitle() As String
        Get
            Return Me.m_ZAxisTitle
        End Get
        Set(ByVal Value As String)
            Me.m_ZAxisTitle = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ZAxisTitleFont() As Font
        Get
            Return Me.m_ZAxisTitleFont
        End Get
        Set(ByVal Value As Font)
            Me.m_ZAxisTitleFont = Value
            Me.m_RefreshGraph()
        End Set
    End Property

#End Region

#Region "Properties to show text on bars and pie items, plus other commands on items"
    Public Property ValuesAlignment() As StringAlignment
        Get
            Return Me.m_ValuesAlignment
        End Get
        Set(ByVal Value As StringAlignment)
            Me.m_ValuesAlignment = Value
            Me.m_RefreshGraph()
        End Set
    End Property

    Public Property LegendText() As String
        Get
            Return Me.m_strLegendCaption
        End Get
        Set(ByVal Value As String)
            Me.m_strLegendCaption = Value
            Me.m_RefreshGraph()
        End Set
    End Property

    ''' <summary>
    ''' Array setting: it marks parameters dirty before the redraw, like the other per-item arrays.
    ''' </summary>
    <Description("Makes items differentiate from others. Effect depends on chart type. Currently used in pie charts to explode items and add optional text.")> _
    Public Property ItemsHighlight() As String()
        Get
            Return Me.m_arrItemsHighlight
        End Get
        Set(ByVal Value As String())
            Me.m_arrItemsHighlight = Value
            Me.m_blnDirtyParameters = True
            Me.m_RefreshGraph()
        End Set
    End Property

    ''' <summary>
    ''' This and the other selection-highlight setters below only store their value and do not
    ''' redraw. The change shows at the next refresh.
    ''' </summary>
    <Description("When set to true, any selection will be highlighted. Effect depends on chart type. Currently used in XYX Quad surface charts.")> _
    Public Property SelectionAutoHighlight() As Boolean
        Get
            Return Me.m_SelectionAutoHighlight
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SelectionAutoHighlight = Value
        End Set
    End Property

    <Description("Default color for items highlighted using SelectionAutoHighlight. You may also use SetItemColor to specify individual colors.")> _
    Public Property SelectionAutoHighlightColor() As Color
        Get
            Return Me.m_SelectionAutoHighlightColor
        End Get
        Set(ByVal Value As Color)
            Me.m_SelectionAutoHighlightColor = Value
        End Set
    End Property

    <Description("Line width for items highlighted using SelectionAutoHighlight.")> _
    Public Property SelectionAutoHighlightLineWidth() As Integer
        Get
            Return Me.m_SelectionAutoHighlightLineWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_SelectionAutoHighlightLineWidth = Value
        End Set
    End Property


    <Description("When true, highlighted lines will be limited to the bounded area of the selection.")> _
    Public Property SelectionAutoHighlightBounded() As Boolean
        Get
            Return Me.m_SelectionAutoHighlightBounded
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SelectionAutoHighlightBounded = Value
        End Set
    End Property

#End Region

#Region "Properties regarding Items' Pictures or decorations"
    ''' <summary>
    ''' Replacing the picture array marks parameters dirty before the redraw.
    ''' </summary>
    Public Property SeriesPictures() As Drawing.Image()
        Get
            Return Me.m_arrSeriesPictures
        End Get
        Set(ByVal Value As Image())
            Me.m_arrSeriesPictures = Value
            Me.m_blnDirtyParameters = True
            Me.m_RefreshGraph()
        End Set
    End Property

#End Region

#Region "Numeric properties for axis range and format"
    ''' <summary>
    ''' A single space as the format hides the Y axis numbers. It zeroes both the left label width
    ''' and the tick length.
    ''' </summary>
    Public Property YAxisNumericFormat() As String
        Get
            Return Me.m_YAxisNumericFormat
        End Get
        Set(ByVal Value As String)
            Me.m_YAxisNumericFormat = Value
            If Value = " " Then
                Me.m_YAxisLeftWidth = 0
                Me.m_YAxisTickLength = 0
            Else
                ' Any other format brings back 5-pixel ticks. The left width is not reset here.
                Me.m_YAxisTickLength = 5
            End If
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property YAxisScaleMode() As SCALEMODE
        Get
            Return Me.m_YAxisScaleMode
        End Get
        Set(ByVal Value As SCALEMODE)
            ' A new scale mode clears the gauge-specific override, invalidates the cached computed
            ' values, and recalculates before the redraw.
            Me.m_YAxisScaleMode = Value
            Me.m_GaugesScaleMode = Nothing
            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property YAxisScaleMinimum() As Double
        Get
            Return Me.m_YAxisScaleMinimum
        End Get
        Set(ByVal Value As Double)
            Me.m_YAxisScaleMinimum = Value
            ' The value is also recorded as the zoom baseline, so resetting a zoom returns to this
            ' explicit minimum.
            Me.m_ZoomYAxisScaleMinOriginal = Value
            ' The gauge-specific minimum is reset to its default whenever the general Y minimum is
            ' set.
            Me.m_GaugesScaleMinimum = Nothing
            ' The cache flag is cleared before m_DoCalc runs, so the recalculation sees the stored
            ' values as out of date.
            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property YAxisScaleMaximum() As Double
        Get
            Return Me.m_YAxisScaleMaximum
        End Get
        Set(ByVal Value As Double)
            Me.m_YAxisScaleMaximum = Value
            ' Same sequence as the minimum: zoom baseline, gauge reset, invalidation,
            ' recalculation, then redraw.
            Me.m_ZoomYAxisScaleMaxOriginal = Value
            Me.m_GaugesScaleMaximum = Nothing
            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ZAxisScaleMode() As SCALEMODE
        Get
            Return Me.m_ZAxisScaleMode
        End Get
        Set(ByVal Value As SCALEMODE)

            ' Z scale setters follow the Y pattern but have no gauge override to clear.
            Me.m_ZAxisScaleMode = Value
            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ZAxisScaleMinimum() As Double
        Get
            Return Me.m_ZAxisScaleMinimumNumeric
        End Get
        Set(ByVal Value As Double)
            Me.m_ZAxisScaleMinimumNumeric = Value
            ' The zoom baseline for Z is kept in step with the explicit minimum.
            Me.m_ZoomZAxisScaleMinOriginal = Value

            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ZAxisScaleMaximum() As Double
        Get
            Return Me.m_ZAxisScaleMaximumNumeric
        End Get
        Set(ByVal Value As Double)
            Me.m_ZAxisScaleMaximumNumeric = Value

            ' The zoom baseline for the Z maximum is kept in step with the explicit value.
            Me.m_ZoomZAxisScaleMaxOriginal = Value
            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ZAxisLabelsRotated() As Boolean
        Get
            Return Me.m_blnZAxisLabelsRotated
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnZAxisLabelsRotated = Value
            Me.m_RefreshGraph()
        End Set
    End Property

    Public Property XAxisNumericFormat() As String
        Get
            Return Me.m_XAxisNumericFormat
        End Get
        Set(ByVal Value As String)
            Me.m_XAxisNumericFormat = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisScaleMode() As SCALEMODE
        Get
            Return Me.m_XAxisScaleMode
        End Get
        Set(ByVal Value As SCALEMODE)
            ' The cache is invalidated and the data recalculated so the X range follows the new
            ' mode.
            Me.m_XAxisScaleMode = Value

            m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisScaleMinimum() As Double
        Get
            Return Me.m_XAxisScaleMinimumNumeric
        End Get
        Set(ByVal Value As Double)
            Me.m_XAxisScaleMinimumNumeric = Value
            ' The zoom baseline for X is kept in step with the explicit minimum.
            Me.m_ZoomXAxisScaleMinOriginal = Value

            Me.m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Date bounds only redraw. They do not invalidate or recalculate the numeric X range.
    ''' </summary>
    Public Property XAxisScaleMinimumDateTime() As Date
        Get
            Return Me.m_XAxisScaleMinimumDateTime
        End Get
        Set(ByVal Value As Date)
            Me.m_XAxisScaleMinimumDateTime = Value
            Me.m_RefreshGraph()
        End Set
    End Property


    ''' <summary>
    ''' These calculated bounds hold the series extremes found by the last calculation, so they only
    ''' reflect new data after m_DoCalc has run.
    ''' </summary>
    Public ReadOnly Property XAxisScaleMaximumCalculated() As Double
        Get
            Return Me.m_dblSeriesMaxX
        End Get
    End Property
    Public ReadOnly Property XAxisScaleMinimumCalculated() As Double
        Get
            Return Me.m_dblSeriesMinX
        End Get
    End Property


    Public ReadOnly Property YAxisScaleMaximumCalculated() As Double
        Get
            Return Me.m_dblSeriesMaxY
        End Get
    End Property
    Public ReadOnly Property YAxisScaleMinimumCalculated() As Double
        Get
            Return Me.m_dblSeriesMinY
        End Get
    End Property
    Public ReadOnly Property ZAxisScaleMaximumCalculated() As Double
        Get
            Return Me.m_dblSeriesMaxZ
        End Get
    End Property
    Public ReadOnly Property ZAxisScaleMinimumCalculated() As Double
        Get
            Return Me.m_dblSeriesMinZ
        End Get
    End Property


    Public Property XAxisScaleMaximum() As Double
        Get
            Return Me.m_XAxisScaleMaximumNumeric
        End Get
        Set(ByVal Value As Double)
            Me.m_XAxisScaleMaximumNumeric = Value
            ' The zoom baseline for the X maximum is kept in step with the explicit value.
            Me.m_ZoomXAxisSCaleMaxOriginal = Value

            Me.m_blnComputedDoublesValid = False
            Me.m_DoCalc()
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Like the date minimum, this setter stores the value and redraws without any recalculation.
    ''' </summary>
    Public Property XAxisScaleMaximumDateTime() As Date
        Get
            Return Me.m_XAxisScaleMaximumDateTime
        End Get
        Set(ByVal Value As Date)
            Me.m_XAxisScaleMaximumDateTime = Value

            Me.m_RefreshGraph()
        End Set
    End Property
#End Region


#Region "Margins management"
    ''' <summary>
    ''' Margin setters store the value and redraw. No range checking is done.
    ''' </summary>
    Public Property MarginTop() As Integer
        Get
            Return Me.m_intMarginTop
        End Get
        Set(ByVal Value As Integer)
            Me.m_intMarginTop = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property MarginLeft() As Integer
        Get
            Return Me.m_intMarginLeft
        End Get
        Set(ByVal Value As Integer)
            Me.m_intMarginLeft = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property MarginRight() As Integer
        Get
            Return Me.m_intMarginRight
        End Get
        Set(ByVal Value As Integer)
            Me.m_intMarginRight = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property MarginBottom() As Integer
        Get
            Return Me.m_intMarginBottom
        End Get
        Set(ByVal Value As Integer)
            Me.m_intMarginBottom = Value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Remark maximum and minimum value in area charts"
    ''' <summary>
    ''' Internal access to the same Y extremes exposed publicly as YAxisScale*Calculated.
    ''' </summary>
    Friend ReadOnly Property SeriesMaxY() As Double
        Get
            Return Me.m_dblSeriesMaxY
        End Get
    End Property
    Friend ReadOnly Property SeriesMinY() As Double
        Get
            Return Me.m_dblSeriesMinY
        End Get
    End Property
    Public Property MarkHighest() As Boolean
        Get
            Return Me.m_blnMarkHighest
        End Get
        Set(ByVal value As Boolean)
            Me.m_blnMarkHighest = value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property MarkLowest() As Boolean
        Get
            Return Me.m_blnMarkLowest
        End Get
        Set(ByVal value As Boolean)
            Me.m_blnMarkLowest = value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Properties to set axis labels rotation"
    Public Property YAxisLabelsRotated() As Boolean
        Get
            Return Me.m_blnYAxisLabelsRotated
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnYAxisLabelsRotated = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property XAxisLabelsRotated() As Boolean
        Get
            Return Me.m_blnXAxisLabelsRotated
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnXAxisLabelsRotated = Value
            ' Setting the plain rotation flag always clears the 90-degree rotation flag, so the
            ' two modes are never left on together by this setter.
            Me.m_blnXAxisLabelsRotated90 = False
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region


#Region "Additional properties for specific chart types"
    Public Property BubbleMaxRadius() As Integer
        Get
            Return Me.m_BubbleMaxRadius
        End Get
        Set(ByVal Value As Integer)
            Me.m_BubbleMaxRadius = Value
            Me.m_RefreshGraph()
        End Set
    End Property


    Public Property PointStyle() As STYLEPOINT
        Get
            Return Me.m_PointStyle
        End Get
        Set(ByVal Value As STYLEPOINT)
            Me.m_PointStyle = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property PointSize() As Integer
        Get
            Return Me.m_PointSize
        End Get
        Set(ByVal Value As Integer)
            Me.m_PointSize = Value
            Me.m_RefreshGraph()
        End Set
    End Property

#End Region

#Region "Properties regarding datatables"


#Region "Standard data table properties"

    Public Property DataTableColor() As Color
        Get
            Return Me.m_DataTableColor
        End Get
        Set(ByVal Value As Color)
            Me.m_DataTableColor = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property DataTableBackColor() As Color
        Get
            Return Me.m_DataTableBackColor
        End Get
        Set(ByVal Value As Color)
            Me.m_DataTableBackColor = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Negative indexes are ignored. Only values of 0 or more are stored and redrawn.
    ''' </summary>
    Public Property DataTableStartIndex() As Integer
        Get
            Return Me.m_DataTableStartIndex
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 Then
                Me.m_DataTableStartIndex = Value
                Me.m_RefreshGraph()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same non-negative filter as DataTableStartIndex. No check against the start index is made.
    ''' </summary>
    Public Property DataTableLastIndex() As Integer
        Get
            Return Me.m_DataTableLastIndex
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 Then
                Me.m_DataTableLastIndex = Value
                Me.m_RefreshGraph()
            End If
        End Set
    End Property
    Public Property DataTableFont() As Font
        Get
            Return Me.m_DataTableFont
        End Get
        Set(ByVal Value As Font)
            Me.m_DataTableFont = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ShowLegendInDataTable() As Boolean
        Get
            Return Me.m_blnShowLegendInDatatable
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnShowLegendInDatatable = Value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Additional Data Table properties"
    Public Property DataTableText() As String
        Get
            Return m_strDataTableCaption
        End Get
        Set(ByVal value As String)
            Me.m_strDataTableCaption = value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Values for the extra table row. DataTableAdditionalRowTitle supplies its heading.
    ''' </summary>
    Public Property DataTableAdditionalRowValues() As String()
        Get
            Return m_DataTableAdditionalRowValues
        End Get
        Set(ByVal value As String())
            Me.m_DataTableAdditionalRowValues = value
            Me.m_RefreshGraph()
        End Set
    End Property

    Public Property DataTableAdditionalRowTitle() As String
        Get
            Return m_DataTableAdditionalRowTitle
        End Get
        Set(ByVal value As String)
            Me.m_DataTableAdditionalRowTitle = value
            Me.m_RefreshGraph()
        End Set
    End Property

#End Region

#End Region

#Region "Backgrounds and background colors"

    ''' <summary>
    ''' Choosing the solid style copies the principal colour into the secondary one, so any
    ''' two-colour fill collapses to a single colour.
    ''' </summary>
    Public Property WallsBackStyle() As STYLEWALLBACKGROUND
        Get
            Return Me.m_WallsBackStyle
        End Get
        Set(ByVal Value As STYLEWALLBACKGROUND)
            Me.m_WallsBackStyle = Value
            If Me.m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID Then
                Me.m_WallsBackColorSecondary = Me.m_WallsBackColorPrincipal
            End If
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Setting the principal colour overwrites the secondary one: the same colour when solid,
    ''' otherwise a much lighter shade of it. A custom secondary colour must therefore be set after
    ''' this property.
    ''' </summary>
    Public Property WallsBackColorPrincipal() As Color
        Get
            Return Me.m_WallsBackColorPrincipal
        End Get
        Set(ByVal Value As Color)
            Me.m_WallsBackColorPrincipal = Value
            If Me.m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID Then
                Me.m_WallsBackColorSecondary = Value
            Else
                ' ControlPaint.LightLight derives the lighter partner from the new principal
                ' colour.
                Me.m_WallsBackColorSecondary = System.Windows.Forms.ControlPaint.LightLight(Me.m_WallsBackColorPrincipal)
            End If
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property WallsBackColorSecondary() As Color
        Get
            Return Me.m_WallsBackColorSecondary
        End Get
        Set(ByVal Value As Color)
            Me.m_WallsBackColorSecondary = Value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Licensing"
    ''' <summary>
    ''' Identificativo unico del licenziatario, impostato con password fornita all'atto dell'acquisto (vedi registrazione)
    ''' </summary>
    <Description("Unique licensee identifier.")> _
    Public Property LicenseeIdentifier() As String
        Get
            Return Me.m_strLicenseeInfo
        End Get
        Set(ByVal Value As String)
            ' An empty or numeric identifier is ignored entirely, leaving the current identifier
            ' and activation state unchanged.
            If Value = "" Or IsNumeric(Value) Then Exit Property
            ' Activation is reset before the new identifier is checked, so a failed check leaves
            ' the control unlicensed.
            m_LicenseActivated = False
            Me.m_strLicenseeInfo = Value
            Me.CheckLicense()
        End Set
    End Property

    ''' <summary>
    ''' Decides m_LicenseActivated from the licensee identifier, then always rebuilds the context
    ''' menu and forces a redraw so the new licence state shows. Identifiers shorter than 8
    ''' characters skip the check and stay unactivated.
    ''' </summary>
    Private Sub CheckLicense()
        Try

            If Me.m_strLicenseeInfo.Length >= 8 Then
                Dim licenseActivationCode As Integer

                Dim licenseeNumericUID As Long
                Dim numericFactor29 As Double
                licenseActivationCode = CInt(Rnd() * IIf(Me.m_strLicenseeInfo.Length > 10, 10 - IIf(Me.m_strLicenseeInfo.Length < 5, 1, 3), 88844292))
                ' The first 8 characters are read as a hexadecimal number. A non-hex prefix
                ' throws, and the empty Catch leaves the control unactivated.
                licenseeNumericUID = Long.Parse(Me.m_strLicenseeInfo.Substring(0, 8), Globalization.NumberStyles.HexNumber)
                numericFactor29 = Math.Sin(3) * licenseeNumericUID * IIf(licenseActivationCode > 0, 0, 0.0000992)
                If numericFactor29 > 15 Then

                    licenseeNumericUID -= IIf(numericFactor29 < 0, 9277, IIf(numericFactor29 < 5, 1989, 0))
                End If
                ' Activation depends only on fixed arithmetic tests applied to the parsed number.
                Me.m_LicenseActivated = (((licenseeNumericUID Mod CInt(19007)) + 1) = 0)
                numericFactor29 = ((licenseeNumericUID / CDbl(829)) + licenseActivationCode)
                If Not Me.m_LicenseActivated Then
                    If numericFactor29 < 288 Then Me.m_LicenseActivated = False
                    Me.m_LicenseActivated = ((licenseeNumericUID Mod CInt(18709)) = 0)
                    If Not Me.m_LicenseActivated Then
                        Me.m_LicenseActivated = ((licenseeNumericUID Mod CInt(3419)) = 0)
                        ' When no test passes, the calling thread is blocked for 5 seconds before
                        ' the menu and graph are refreshed.
                        If Not Me.m_LicenseActivated Then Threading.Thread.Sleep(5000)
                    Else

                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        ' Runs after the Try whether or not the check succeeded or threw.
        Me.m_RefreshContextualMenu()
        ' The True argument is passed so the redraw happens even when it might otherwise be
        ' skipped after a licence change.
        Me.m_RefreshGraph(True)
    End Sub
#End Region

#Region "Calculations"
    Public Property CalculationLineStyle() As Pen
        Get
            Return Me.m_CalculationLineStyle
        End Get
        Set(ByVal Value As Pen)
            Me.m_CalculationLineStyle = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Changing the calculation reruns only the additional calculations, not the full m_DoCalc,
    ''' before redrawing.
    ''' </summary>
    Public Property Calculation() As CALCULATION
        Get
            Return m_CalculationStyle
        End Get
        Set(ByVal Value As CALCULATION)
            Me.m_CalculationStyle = Value
            'Determine calculations.
            Me.m_DoCalcAdditional()
            Me.m_RefreshGraph()
        End Set
    End Property

    ''' <summary>
    ''' Recomputed from the series data on every read. Nothing is cached, and the index goes
    ''' straight to Series.
    ''' </summary>
    Public ReadOnly Property CalculationTrendLine(ByVal serieIndex As Integer) As Trendline
        Get
            Return Statistics.CalculateLinearRegression2D(Me.Series(serieIndex))
        End Get
    End Property
#End Region


#Region "Grid and axes"
    Public Property ShowXAxis() As Boolean
        Get
            Return Me.m_blnXAxis
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnXAxis = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ShowYAxis() As Boolean
        Get
            Return Me.m_blnYAxis
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnYAxis = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    Public Property ShowZAxis() As Boolean
        Get
            Return Me.m_blnZAxis
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnZAxis = Value
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region

#Region "Graph auto-scroll and auto-refresh"
    ''' <summary>
    ''' Returns the control's own horizontal scroll bar, not a copy, so callers change the live
    ''' control.
    ''' </summary>
    Public ReadOnly Property XAxisScrollBar() As HScrollBar
        Get
            Return Me.HScrollBar1
        End Get
    End Property
    ''' <summary>
    ''' The getter assigns the result through the property name.
    ''' </summary>
    Public Property AutoRefresh() As Boolean
        Get
            AutoRefresh = Me.m_blnAutoRefresh
        End Get
        Set(ByVal Value As Boolean)
            ' Turning auto-refresh on redraws immediately, before the flag is stored, so pending
            ' changes show at once.
            If Value Then
                Me.RefreshChart()
            End If
            Me.m_blnAutoRefresh = Value
        End Set
    End Property
#End Region


#Region "Labels, authors and others"

    Public Property ShowItemsLegend() As Boolean
        Get
            Return Me.m_blnItemsLegend
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnItemsLegend = Value
            Me.m_RefreshGraph()
        End Set
    End Property

    Public Property ValuesColor() As Color
        Get
            Return Me.m_ValuesColor
        End Get
        Set(ByVal Value As Color)
            Me.m_ValuesColor = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Colour behind the value captions. Like the other caption setters it redraws immediately.
    ''' </summary>
    Public Property ValuesBackColor() As Color
        Get
            Return Me.m_ValuesBackColor
        End Get
        Set(ByVal Value As Color)
            Me.m_ValuesBackColor = Value
            Me.m_RefreshGraph()
        End Set
    End Property
    ''' <summary>
    ''' Style assigned to the legend (call STYLECAPTION enumeration class for the exact options available)
    ''' </summary>
    Public Property ValuesStyle() As STYLECAPTION
        Get
            Return Me.m_ValuesStyle
        End Get
        Set(ByVal Value As STYLECAPTION)
            Me.m_ValuesStyle = Value
            Me.m_RefreshGraph()
        End Set
    End Property

    ''' <summary>
    ''' Where captions are placed relative to their items. Setting it redraws immediately.
    ''' </summary>
    Public Property ValuesLocationStyle() As STYLECAPTIONLOCATION
        Get
            Return Me.m_ValuesLocationStyle
        End Get
        Set(ByVal Value As STYLECAPTIONLOCATION)
            Me.m_ValuesLocationStyle = Value
            Me.m_RefreshGraph()
        End Set
    End Property


    Public Property ValuesFormat() As String
        Get
            Return Me.m_strValuesFormat
        End Get
        Set(ByVal Value As String)
            ' The formatted-value cache is cleared so strings produced with the old format are not
            ' reused in the next redraw.
            Me.m_strValuesFormat = Value
            Me.m_valuesFormattedDict.Clear()
            Me.m_RefreshGraph()
        End Set
    End Property
#End Region


End Class
