Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Properties"
    ''' <summary>
    ''' Setting this stores the flag and then calls m_RefreshGraph(False), as most setters in this
    ''' region do. When the flag is on, the rounded, cylinder and picture bar graphs register a
    ''' value caption for every bar, even while values are hidden.
    ''' </summary>
    Public Property HotSpotsEnabled() As Boolean
        Get
            Return m_blnHotSpots
        End Get
        Set(ByVal Value As Boolean)
            m_blnHotSpots = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property HotSpotShowCross() As Boolean
        Get
            Return m_HotSpotCross
        End Get
        Set(ByVal Value As Boolean)
            m_HotSpotCross = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property HotSpotBackColor() As Color
        Get
            Return m_HotSpotBackColor
        End Get
        Set(ByVal Value As Color)
            m_HotSpotBackColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property HotSpotColor() As Color
        Get
            Return m_HotSpotColor
        End Get
        Set(ByVal Value As Color)
            m_HotSpotColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the caller's Pen object itself. Assigning a reference type stores the
    ''' reference, not a copy.
    ''' </summary>
    Public Property HotSpotOutlineStyle() As Pen
        Get
            Return m_HotSpotOutlineStyle
        End Get
        Set(ByVal Value As Pen)
            m_HotSpotOutlineStyle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' One list of tooltip texts per series, indexed by item.
    ''' </summary>
    Public Property HotSpotTooltips() As ArrayList()
        Get
            Return m_HotSpotToolTips
        End Get
        Set(ByVal Value As ArrayList())
            ' This setter does not call m_RefreshGraph, unlike most setters here, so new tooltip
            ' lists take no effect until the next redraw.
            m_HotSpotToolTips = Value
        End Set
    End Property

    ''' <summary>
    ''' One list of colours per series; an entry overrides the series colour for that item.
    ''' </summary>
    Public Property ItemColors() As List(Of Color)()
        Get
            Return m_ItemsColor
        End Get
        Set(ByVal Value As List(Of Color)())
            ' Each array slot is one series' list, so an entry is found by series index first and
            ' item index second.
            m_ItemsColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Caption templates by caption index; "$$" stands for the formatted value.
    ''' </summary>
    Public Property ValuesCaptions() As String()
        Get
            Return m_ValuesCaptions
        End Get
        Set(ByVal Value As String())
            m_ValuesCaptions = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property LegendBackColor() As Color
        Get
            Return m_LegendBackColor
        End Get
        Set(ByVal Value As Color)
            m_LegendBackColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property XAxisColor() As Color
        Get
            Return m_XAxisColor
        End Get
        Set(ByVal Value As Color)
            m_XAxisColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property YAxisColor() As Color
        Get
            Return m_YAxisColor
        End Get
        Set(ByVal Value As Color)
            m_YAxisColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ZAxisColor() As Color
        Get
            Return m_ZAxisColor
        End Get
        Set(ByVal Value As Color)
            m_ZAxisColor = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' The Brush object passed in is stored by reference, like the outline pen above.
    ''' </summary>
    Public Property SurfaceBrushStyle() As Brush
        Get
            Return m_SurfaceBrushStyle
        End Get
        Set(ByVal Value As Brush)
            m_SurfaceBrushStyle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShadowOffset() As Integer
        Get
            Return m_intShadowOffset
        End Get
        Set(ByVal Value As Integer)
            m_intShadowOffset = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShadowSmooth() As Boolean
        Get
            Return m_blnShadowSmooth
        End Get
        Set(ByVal Value As Boolean)
            m_blnShadowSmooth = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ShadowColored() As Boolean
        Get
            Return m_blnColoredShadows
        End Get
        Set(ByVal Value As Boolean)
            m_blnColoredShadows = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property XAxisLabelsRotated90() As Boolean
        Get
            Return m_blnXAxisLabelsRotated90
        End Get
        Set(ByVal Value As Boolean)
            m_blnXAxisLabelsRotated90 = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ZAxisDividersCount() As Long
        Get
            Return m_lngNumDividersZ
        End Get
        Set(ByVal Value As Long)
            m_lngNumDividersZ = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' Rotation of the XYZ styles about the X axis, in radians.
    ''' </summary>
    Public Property XAxisAngle() As Double
        Get
            ' Stored in radians. The context menu handlers below ask for degrees and convert, so
            ' 30 degrees is kept as about 0.5236.
            Return m_XYZ_XAngle
        End Get
        Set(ByVal Value As Double)
            m_XYZ_XAngle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property YAxisAngle() As Double
        Get
            Return m_XYZ_YAngle
        End Get
        Set(ByVal Value As Double)
            m_XYZ_YAngle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property ZAxisAngle() As Double
        Get
            Return m_XYZ_ZAngle
        End Get
        Set(ByVal Value As Double)
            m_XYZ_ZAngle = Value
            m_RefreshGraph(False)
        End Set
    End Property

    ''' <summary>
    ''' A chart in composite mode draws over the surface it is given, inside ChartInnerRectangle.
    ''' </summary>
    Public Property CompositeMode() As Boolean
        Get
            Return m_blnCompositeMode
        End Get
        Set(ByVal Value As Boolean)
            ' This setter triggers no refresh, and neither does the ChartInnerRectangle setter, so
            ' composite settings take effect on the next draw.
            m_blnCompositeMode = Value
        End Set
    End Property

    Public Property ChartInnerRectangle() As Rectangle
        Get
            Return m_rectChart
        End Get
        Set(ByVal Value As Rectangle)
            ' m_ZoomApply also reads this rectangle's width and height to turn a pixel drag offset
            ' into an axis value.
            m_rectChart = Value
        End Set
    End Property

    ''' <summary>
    ''' Width of the Y axis labels on one side as last laid out. Setting it fixes that side's
    ''' width; 0 has it measured again.
    ''' </summary>
    Public Property YAxisCurrentWidth(ByVal location As STYLEYAXISLOCATION) As Integer
        Get
            ' A single stored width serves both sides. With BOTH, either location returns the same
            ' value, and a location that does not match the current one returns 0.
            If m_YAxisLocation = STYLEYAXISLOCATION.STYLEYAXISLOCATION_BOTH Or m_YAxisLocation = location Then Return m_YAxisCurrentWidth
            Return 0
        End Get
        Set(ByVal Value As Integer)
            ' Only RIGHT writes the right width. Every other location, including BOTH, writes the
            ' left width. No refresh is made, unlike the YAxisLeftWidth and YAxisRightWidth
            ' setters.
            If location = STYLEYAXISLOCATION.STYLEYAXISLOCATION_RIGHT Then
                m_YAxisRightWidth = Value
            Else
                m_YAxisLeftWidth = Value
            End If
        End Set
    End Property

    Public Property YAxisLeftWidth() As Integer
        Get
            Return m_YAxisLeftWidth
        End Get
        Set(ByVal Value As Integer)
            m_YAxisLeftWidth = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property YAxisRightWidth() As Integer
        Get
            Return m_YAxisRightWidth
        End Get
        Set(ByVal Value As Integer)
            m_YAxisRightWidth = Value
            m_RefreshGraph(False)
        End Set
    End Property

    Public Property GaugesScaleMinimum(ByVal gaugeIndex As Integer) As Double
        Get
            ' gaugeIndex indexes m_GaugesScaleMinimum directly, with no range check in this
            ' property.
            Return m_GaugesScaleMinimum(gaugeIndex)
        End Get
        Set(ByVal Value As Double)
            m_GaugesScaleMinimum(gaugeIndex) = Value
            m_RefreshGraph(False)
        End Set
    End Property
#End Region

#Region "Clone and SVG"
    ''' <summary>
    ''' A new control with a copy of every setting and series. It keeps its own window, drawing
    ''' surface, chart collection and event handlers.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As New Super2d3dGraph
        ' Fields with these names are not copied, so the clone keeps the window parts, drawing
        ' surface, data grid link, timer and caption collection it was constructed with.
        Dim own() As String = {"components", "_HScrollBar1", "_m_DataSource", "m_Charts", "_g", "m_surface", "m_surfaceOwn", "timerZoom", "m_vcc"}
        ' DeclaredOnly limits the copy to fields of this class, so nothing held by UserControl
        ' itself is copied by this loop.
        For Each f As System.Reflection.FieldInfo In GetType(Super2d3dGraph).GetFields(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.DeclaredOnly)
            ' Delegate-typed fields are skipped so event handlers on the original are not carried
            ' over. SetValue assigns reference-type fields such as arrays and lists as references,
            ' so the clone and the original point at the same objects.
            If Array.IndexOf(own, f.Name) < 0 And Not GetType([Delegate]).IsAssignableFrom(f.FieldType) Then f.SetValue(c, f.GetValue(Me))
        Next
        ' Size belongs to the base control and is outside the DeclaredOnly field copy, so it is
        ' copied by hand.
        c.Size = Me.Size
        Return c
    End Function

    ''' <summary>
    ''' Draws the chart once more while CustomGraphics records each call, and returns the SVG.
    ''' </summary>
    Public Function CreateSVG(ByVal scaleToFit As Boolean) As String
        ' svgMode must be switched on before the redraw so the drawing calls of that pass are
        ' recorded.
        _g.svgMode = True
        Try
            m_RefreshGraph(True)
            ' The Return runs inside the Try, so the Finally still turns svgMode off after the
            ' result is taken, and also when drawing throws.
            Return _g(scaleToFit)
        Finally
            _g.svgMode = False
        End Try
    End Function
#End Region

#Region "Context menu"
    ''' <summary>
    ''' Asks for a number in the dialog language; non-numeric text and Cancel give "".
    ''' </summary>
    Private Function m_AskNumber(ByVal strEnglish As String, ByVal strSpanish As String, ByVal strDefault As String) As String
        Dim txt As String
        ' Only English selects the English prompt. Every other language setting gets the Spanish
        ' text.
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(m_BultInDialogLanguage, strEnglish, strEnglish, strDefault)
        Else
            txt = MyInputBox.InputBox2(m_BultInDialogLanguage, strSpanish, strSpanish, strDefault)
        End If
        ' Callers test for "" before calling CDbl, so the conversion only sees text that IsNumeric
        ' accepted. For example, "12.5" comes back unchanged and "abc" comes back as "".
        If IsNumeric(txt) Then Return txt
        Return ""
    End Function

    ''' <summary>
    ''' Selected pie slices get a highlight, which explodes them; a second click takes it back.
    ''' </summary>
    Private Sub ContextMenu_ExplodePie_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' ValidateParameters runs before m_arrItemsHighlight is indexed by item.
        ValidateParameters()
        ' The highlight is toggled by item index only. Two selected values with the same item
        ' index in different series flip the same entry twice and end where they started.
        For Each vc As ValueCaption In m_ItemsSelected
            If vc Is Nothing Then Continue For
            ' An empty string means not highlighted and a single space marks a highlighted slice.
            If m_arrItemsHighlight(vc.itemIndex) = "" Then
                m_arrItemsHighlight(vc.itemIndex) = " "
            Else
                m_arrItemsHighlight(vc.itemIndex) = ""
            End If
        Next
        m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_SelectionValueAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String = m_AskNumber("Value to add to the selection:", "Valor a sumar a la selección:", "0")
        If txt <> "" Then SelectionOpAdd(0, CDbl(txt))
    End Sub

    Private Sub ContextMenu_SelectionValueSubtract_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String = m_AskNumber("Value to subtract from the selection:", "Valor a restar de la selección:", "0")
        ' Subtraction reuses SelectionOpAdd with the number negated, so entering 5 adds -5.
        If txt <> "" Then SelectionOpAdd(0, -CDbl(txt))
    End Sub

    Private Sub ContextMenu_SelectionValueMultiply_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String = m_AskNumber("Multiply the selection by:", "Multiplicar la selección por:", "1")
        ' The default of 1 leaves the values unchanged if accepted as is.
        If txt <> "" Then SelectionOpMultiply(1, CDbl(txt))
    End Sub

    Private Sub ContextMenu_SelectionValueDivide_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String = m_AskNumber("Divide the selection by:", "Dividir la selección entre:", "1")
        ' Division is done as multiplication by the reciprocal, so 4 multiplies by 0.25. A zero
        ' entry is refused before 1 / CDbl(txt) is evaluated, because AndAlso short-circuits.
        If txt <> "" AndAlso CDbl(txt) <> 0 Then SelectionOpMultiply(1, 1 / CDbl(txt))
    End Sub

    Private Sub ContextMenu_ZAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The mode is set through the property. The explicit refresh below only runs when
        ' m_blnAutoRefresh is False.
        Me.ZAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Expects "min,max", as the X and Y axis handlers do.
    ''' </summary>
    Private Sub ContextMenu_ZAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for Z-axis", ZAxisScaleMinimum & "," & ZAxisScaleMaximum)
        Else
            S = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca los valores mínimo y máximo separados por una coma (ejemplo: -500,1500):", "Especificar escala para eje Z", ZAxisScaleMinimum & "," & ZAxisScaleMaximum)
        End If
        ' Without a comma, for example on Cancel or a single number, nothing changes.
        If S.IndexOf(",") >= 0 Then
            ' Only the first two parts are used. "-500,1500" gives a minimum of "-500" and a
            ' maximum of "1500", and any third part is ignored.
            Dim Parts() As String = S.Split(",")
            ZAxisScaleMinimum = Parts(0)
            ZAxisScaleMaximum = Parts(1)
            ' The mode is switched to fixed only after both bounds are stored.
            ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            If m_blnAutoRefresh = False Then m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' The rotation angles are asked in degrees and kept in radians.
    ''' </summary>
    Private Sub ContextMenu_XAxisAngle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The default shown is the current angle in whole degrees. For example, 0.7854 radians is
        ' offered as 45.
        Dim txt As String = m_AskNumber("X axis rotation angle (degrees):", "Ángulo de rotación del eje X (grados):", CStr(Math.Round(XAxisAngle * 180 / Math.PI)))
        ' Degrees are converted back to radians, so an entry of 90 is stored as about 1.5708.
        If txt <> "" Then XAxisAngle = CDbl(txt) * Math.PI / 180
        If txt <> "" And m_blnAutoRefresh = False Then m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_YAxisAngle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String = m_AskNumber("Y axis rotation angle (degrees):", "Ángulo de rotación del eje Y (grados):", CStr(Math.Round(YAxisAngle * 180 / Math.PI)))
        If txt <> "" Then YAxisAngle = CDbl(txt) * Math.PI / 180
        If txt <> "" And m_blnAutoRefresh = False Then m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_ZAxisAngle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String = m_AskNumber("Z axis rotation angle (degrees):", "Ángulo de rotación del eje Z (grados):", CStr(Math.Round(ZAxisAngle * 180 / Math.PI)))
        If txt <> "" Then ZAxisAngle = CDbl(txt) * Math.PI / 180
        If txt <> "" And m_blnAutoRefresh = False Then m_RefreshGraph(True)
    End Sub
#End Region

#Region "Zoom"
    ''' <summary>
    ''' Zoom starts from the fixed scale when one was set, otherwise from the data's own range.
    ''' </summary>
    Friend Sub ValidateZoomScaleParameters()
        ' A maximum not above its minimum, as when no original range has been stored yet, makes
        ' the axis fall back to the current series range.
        If m_ZoomXAxisSCaleMaxOriginal <= m_ZoomXAxisScaleMinOriginal Then
            m_ZoomXAxisScaleMinOriginal = m_dblSeriesMinX
            m_ZoomXAxisSCaleMaxOriginal = m_dblSeriesMaxX
        End If
        If m_ZoomYAxisScaleMaxOriginal <= m_ZoomYAxisScaleMinOriginal Then
            m_ZoomYAxisScaleMinOriginal = m_dblSeriesMinY
            m_ZoomYAxisScaleMaxOriginal = m_dblSeriesMaxY
        End If
        If m_ZoomZAxisScaleMaxOriginal <= m_ZoomZAxisScaleMinOriginal Then
            m_ZoomZAxisScaleMinOriginal = m_dblSeriesMinZ
            m_ZoomZAxisScaleMaxOriginal = m_dblSeriesMaxZ
        End If
        ' Non-positive settings are replaced by a 0.25 step and a factor of 1, so the zoom
        ' arithmetic never divides by zero.
        If m_ZoomInterval <= 0 Then m_ZoomInterval = 0.25
        If m_ZoomFactor <= 0 Then m_ZoomFactor = 1
        ' The target is kept at least one step. Example: interval 0.25, target 0.1 and factor 1
        ' give a target of 1.
        If m_ZoomTargetFactor < m_ZoomInterval Then m_ZoomTargetFactor = Math.Max(m_ZoomFactor, m_ZoomInterval)
    End Sub

    ''' <summary>
    ''' Narrows each zoomed axis to its original range over the zoom factor, moved by the dragged
    ''' offset, and recalculates. m_RefreshGraph puts the user's scales back after drawing.
    ''' </summary>
    Private Sub m_ZoomApply()
        ' The modes are saved because zooming forces FIXED only for the m_DoCalc call below. They
        ' are restored right after it.
        Dim modeX As SCALEMODE = m_XAxisScaleMode, modeY As SCALEMODE = m_YAxisScaleMode, modeZ As SCALEMODE = m_ZAxisScaleMode
        Dim half, center As Double
        ValidateZoomScaleParameters()
        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.XAXIS_ONLY Then
            half = (m_ZoomXAxisSCaleMaxOriginal - m_ZoomXAxisScaleMinOriginal) / 2
            ' Math.Max guards a zero-width chart. Example: original range 0 to 100, factor 2 and a
            ' 100 px offset on a 400 px chart give half 50 and center 50 - 100*2*50/400/2 = 37.5,
            ' so the axis shows 12.5 to 62.5. With no offset it would show 25 to 75.
            center = m_ZoomXAxisScaleMinOriginal + half - m_ZoomOffsetX * 2 * half / Math.Max(m_rectChart.Width, 1) / m_ZoomFactor
            m_XAxisScaleMinimumNumeric = center - half / m_ZoomFactor
            m_XAxisScaleMaximumNumeric = center + half / m_ZoomFactor
            m_XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If
        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.YAXIS_ONLY Then
            half = (m_ZoomYAxisScaleMaxOriginal - m_ZoomYAxisScaleMinOriginal) / 2
            ' This is the same formula on the Y axis. The pixel scale comes from the chart height,
            ' so a positive offset also lowers the center value.
            center = m_ZoomYAxisScaleMinOriginal + half - m_ZoomOffsetY * 2 * half / Math.Max(m_rectChart.Height, 1) / m_ZoomFactor
            m_YAxisScaleMinimum = center - half / m_ZoomFactor
            m_YAxisScaleMaximum = center + half / m_ZoomFactor
            m_YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If
        If m_ZoomMode = ZOOM_MODE.BOTH_AXIS Or m_ZoomMode = ZOOM_MODE.ZAXIS_ONLY Then
            half = (m_ZoomZAxisScaleMaxOriginal - m_ZoomZAxisScaleMinOriginal) / 2
            ' The Z axis takes its pixel scale from the chart width, like X.
            center = m_ZoomZAxisScaleMinOriginal + half - m_ZoomOffsetZ * 2 * half / Math.Max(m_rectChart.Width, 1) / m_ZoomFactor
            m_ZAxisScaleMinimumNumeric = center - half / m_ZoomFactor
            m_ZAxisScaleMaximumNumeric = center + half / m_ZoomFactor
            m_ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If
        ' m_DoCalc runs while the zoomed axes are FIXED, so the narrowed bounds are used. The
        ' original modes are put back only afterwards.
        m_DoCalc()
        m_XAxisScaleMode = modeX
        m_YAxisScaleMode = modeY
        m_ZAxisScaleMode = modeZ
    End Sub

    ''' <summary>
    ''' Each tick moves the zoom and the pan halfway to their targets, so they glide; the mouse
    ''' wheel and dragging only move the targets.
    ''' </summary>
    Private Sub timerZoom_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' A zoom-out can push the target below one step. It is raised back here, so the factor
        ' never reaches zero.
        If m_ZoomTargetFactor < m_ZoomInterval Then m_ZoomTargetFactor = m_ZoomInterval
        ' Redraws stop once the factor is within 0.001 and every offset within half a pixel of its
        ' target, so an idle timer does no drawing.
        m_ZoomOldChanges = Math.Abs(m_ZoomTargetFactor - m_ZoomFactor) > 0.001 Or Math.Abs(m_ZoomTargetOffsetX - m_ZoomOffsetX) > 0.5 _
            Or Math.Abs(m_ZoomTargetOffsetY - m_ZoomOffsetY) > 0.5 Or Math.Abs(m_ZoomTargetOffsetZ - m_ZoomOffsetZ) > 0.5
        If m_ZoomOldChanges Then
            ' Halving the gap each tick makes the motion ease out. Going from factor 1 to target 2
            ' gives 1.5, 1.75, 1.875 and so on. It takes 10 ticks, about half a second at 50 ms,
            ' to get within 0.001.
            m_ZoomFactor += (m_ZoomTargetFactor - m_ZoomFactor) / 2
            m_ZoomOffsetX += (m_ZoomTargetOffsetX - m_ZoomOffsetX) / 2
            m_ZoomOffsetY += (m_ZoomTargetOffsetY - m_ZoomOffsetY) / 2
            m_ZoomOffsetZ += (m_ZoomTargetOffsetZ - m_ZoomOffsetZ) / 2
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_ZoomToggle(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomEnabled = Not m_ZoomEnabled
        ' The timer and its handler are created once. Later toggles only enable or disable it, so
        ' the handler is never attached twice.
        If timerZoom Is Nothing Then
            timerZoom = New System.Windows.Forms.Timer
            timerZoom.Interval = 50
            AddHandler timerZoom.Tick, AddressOf timerZoom_Tick
        End If
        ValidateZoomScaleParameters()
        timerZoom.Enabled = m_ZoomEnabled
        m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_ZoomIn(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Zooming in or out first turns zoom on if needed, so the timer is running to move the
        ' factor.
        If Not m_ZoomEnabled Then ContextMenu_ZoomToggle(sender, e)
        m_ZoomTargetFactor += m_ZoomInterval
    End Sub

    Private Sub ContextMenu_ZoomOut(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not m_ZoomEnabled Then ContextMenu_ZoomToggle(sender, e)
        ' With a step of 0.25, a target of 0.25 drops to 0 here. The next tick lifts it back to
        ' 0.25.
        m_ZoomTargetFactor -= m_ZoomInterval
    End Sub

    Private Sub ContextMenu_ZoomRestore(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only the targets are reset. The factor and offsets then glide back through the timer
        ' ticks, and only while the timer is running.
        m_ZoomTargetFactor = 1
        m_ZoomTargetOffsetX = 0
        m_ZoomTargetOffsetY = 0
        m_ZoomTargetOffsetZ = 0
    End Sub

    Private Sub ContextMenu_ZoomModeBothAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Changing the zoom mode redraws at once, so the newly selected axes are zoomed.
        m_ZoomMode = ZOOM_MODE.BOTH_AXIS
        m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_ZoomModeOnlyXAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomMode = ZOOM_MODE.XAXIS_ONLY
        m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_ZoomModeOnlyYAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomMode = ZOOM_MODE.YAXIS_ONLY
        m_RefreshGraph(True)
    End Sub

    Private Sub ContextMenu_ZoomModeOnlyZAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomMode = ZOOM_MODE.ZAXIS_ONLY
        m_RefreshGraph(True)
    End Sub
#End Region

#Region "Selection and grid"
    Private Sub m_ItemsSelected_Add(ByVal dx As Double, ByVal dy As Double, ByVal xMinCap As Double, ByVal xMaxCap As Double, ByVal yMinCap As Double, ByVal yMaxCap As Double)
        ' Both wrappers feed m_ItemsSelected_Change with an operation. Here the delta is added,
        ' and MultiplyBy below multiplies instead.
        m_ItemsSelected_Change(Function(v, d) v + d, dx, dy, xMinCap, xMaxCap, yMinCap, yMaxCap)
    End Sub

    Private Sub m_ItemsSelected_MultiplyBy(ByVal dx As Double, ByVal dy As Double, ByVal xMinCap As Double, ByVal xMaxCap As Double, ByVal yMinCap As Double, ByVal yMaxCap As Double)
        m_ItemsSelected_Change(Function(v, d) v * d, dx, dy, xMinCap, xMaxCap, yMinCap, yMaxCap)
    End Sub

    ''' <summary>
    ''' Applies op to each selected value: a plain value is a y; a point's first entry is its x
    ''' and its second its y. Results are held within the caps.
    ''' </summary>
    Private Sub m_ItemsSelected_Change(ByVal op As Func(Of Double, Double, Double), ByVal dx As Double, ByVal dy As Double, ByVal xMinCap As Double, ByVal xMaxCap As Double, ByVal yMinCap As Double, ByVal yMaxCap As Double)
        Dim v As Object
        For Each vc As ValueCaption In m_ItemsSelected
            If vc Is Nothing Then Continue For
            ' The value is read by series first and item second, the same order the caption
            ' indices carry.
            v = m_arrSeries(vc.seriesIndex)(vc.itemIndex)
            If IsArray(v) Then
                ' For an array value, writing v(0) and v(1) changes that array in place, so no
                ' write-back is needed. Example: y 95 plus 10 with a y cap of 100 gives 100.
                v(0) = Math.Min(Math.Max(op(v(0), dx), xMinCap), xMaxCap)
                v(1) = Math.Min(Math.Max(op(v(1), dy), yMinCap), yMaxCap)
            Else
                ' A plain value is a copy in v, so the result has to be stored back into the
                ' series.
                m_arrSeries(vc.seriesIndex)(vc.itemIndex) = Math.Min(Math.Max(op(v, dy), yMinCap), yMaxCap)
            End If
        Next
        ' The flag is cleared before m_DoCalc recalculates from the changed series. The refresh
        ' comes last, so it draws the new values.
        m_blnComputedDoublesValid = False
        m_DoCalc()
        m_RefreshGraph(False)
    End Sub

    ''' <summary>
    ''' Shows the data of a grid: the chart reads its series by the given scheme, redraws when a
    ''' cell changes and follows the cells selected in the grid.
    ''' </summary>
    Public Sub SetDataSource(ByVal grid As DataGridView, ByVal scheme As DATASOURCE_SCHEME)
        ' The scheme and grid are both stored before loading, because the load reads both.
        m_DataSourceMode = scheme
        ' m_DataSource is handled with Handles clauses, so assigning it attaches the
        ' CellValueChanged and SelectionChanged handlers below.
        m_DataSource = grid
        m_DataSourceLoad()
    End Sub

    ''' <summary>The grid cell of a value: series are columns in CELL_VALUES, rows otherwise.</summary>
    Private Function m_DataSourceCell(ByVal vc As ValueCaption) As DataGridViewCell
        ' DataGridView indexes as (column, row). With CELL_VALUES, series 2 item 5 is column 2 row
        ' 5; otherwise it is column 5 row 2.
        Return If(m_DataSourceMode = DATASOURCE_SCHEME.CELL_VALUES, m_DataSource(vc.seriesIndex, vc.itemIndex), m_DataSource(vc.itemIndex, vc.seriesIndex))
    End Function

    Private Sub m_DataSourceLoad()
        ' Every load builds a new SeriesFactory and reads the whole grid again, even when only one
        ' cell changed.
        Dim sf As New SeriesFactory
        sf.AddDataFromSource(m_DataSource, m_DataSourceMode)
        sf.ApplyTo(Me)
    End Sub

    Private Sub m_DataSource_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_DataSource.CellValueChanged
        ' While m_blnDataSourceUpdating is True, cell edits do not trigger a reload.
        If Not m_blnDataSourceUpdating Then m_DataSourceLoad()
    End Sub

    ''' <summary>
    ''' A cell maps to a series and item as SeriesFactory.AddDataFromSource reads the scheme:
    ''' columns are series in CELL_VALUES, rows otherwise. Changes the chart makes in the grid
    ''' itself are not mirrored back.
    ''' </summary>
    Private Sub m_DataSource_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_DataSource.SelectionChanged
        ' With no caption collection there is nothing to match cells against, so the grid
        ' selection is ignored.
        If m_blnDataSourceUpdating Or m_vcc Is Nothing Then Exit Sub
        ' The chart selection is replaced by the grid selection, not merged with it.
        m_ItemsSelected.Clear()
        For Each cell As DataGridViewCell In m_DataSource.SelectedCells
            ' The argument order mirrors m_DataSourceCell. Cells with no matching caption, such as
            ' headers or values not drawn, are skipped.
            Dim vc As ValueCaption = If(m_DataSourceMode = DATASOURCE_SCHEME.CELL_VALUES, m_vcc.GetByItemIndex(cell.ColumnIndex, cell.RowIndex), m_vcc.GetByItemIndex(cell.RowIndex, cell.ColumnIndex))
            If vc IsNot Nothing Then m_ItemsSelected.Add(vc)
        Next
        SelectionRefresh()
    End Sub
#End Region

End Class
