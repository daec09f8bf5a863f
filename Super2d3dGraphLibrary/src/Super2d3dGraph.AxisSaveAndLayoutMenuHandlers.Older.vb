' Context-menu handlers that let the user change a chart's titles, axes, scales, legend, shadows,
' 3D look and margins, and save the chart as a PNG file. Each handler writes to one of the
' control's public properties, so any redraw or clamping happens in those property setters and not
' here. Prompts and dialog captions come in English when m_BultInDialogLanguage is LANG_ENGLISH
' and in Spanish for any other value. Handlers shared by several menu items tell the items apart
' by their caption, matching either language. Option Strict Off lets string input from InputBox be
' assigned straight to numeric properties.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl

#Region "Private Methods"

    ''' <summary>
    ''' Asks for a new X-axis title, prefilled with the current one. InputBox returns an empty
    ''' string on Cancel, which the check below treats as no change.
    ''' </summary>
    Private Sub ContextMenu_XAxisTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter X-Axis' title:", "Change X-Axis' title", XAxisTitle)
        Else
            S = InputBox("Introduzca el título del eje X:", "Cambiar el título del eje X", XAxisTitle)
        End If
        ' A whitespace-only entry passes the empty check and is trimmed to an empty title.
        If S <> "" Then XAxisTitle = Trim(S)
    End Sub

    ''' <summary>
    ''' Same flow as the X-axis title handler, applied to YAxisTitle.
    ''' </summary>
    Private Sub ContextMenu_YAxisTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter Y-Axis' title:", "Change Y-Axis' title", YAxisTitle)
        Else
            S = InputBox("Introduzca el título del eje Y:", "Cambiar el título del eje Y", YAxisTitle)
        End If
        If S <> "" Then YAxisTitle = Trim(S)
    End Sub

    ''' <summary>
    ''' Saves the chart as a PNG at a resolution of 300, then restores whatever resolution was
    ''' active before.
    ''' </summary>
    Private Sub ContextMenu_SaveHighQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objDialogSave As SaveFileDialog = New SaveFileDialog()
        ' Reads the current resolution before the dialog opens so it can be put back after the
        ' save.
        Dim intResolutionPrevious As Integer = Resolution()

        objDialogSave.AddExtension = True
        objDialogSave.DefaultExt = "PNG"

        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            objDialogSave.Filter = "PNG format|*.png"
            objDialogSave.Title = "Save chart to file"
        Else
            objDialogSave.Filter = "Formato PNG|*.png"
            objDialogSave.Title = "Salvar imagen de gráfica a disco"
        End If

        ' The resolution changes only after the user confirms a file name, so cancelling leaves it
        ' untouched.
        If objDialogSave.ShowDialog() = DialogResult.OK Then
            Resolution = 300
            Try
                Image.Save(objDialogSave.FileName(), System.Drawing.Imaging.ImageFormat.Png)
            Finally
                Resolution = intResolutionPrevious
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same save flow as the high-quality handler, but it sets the resolution to 72 for the save.
    ''' </summary>
    Private Sub ContextMenu_SaveStandardQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objDialogSave As SaveFileDialog = New SaveFileDialog()
        Dim intResolutionPrevious As Integer = Resolution()
        objDialogSave.DefaultExt = "PNG"
        objDialogSave.AddExtension = True

        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            objDialogSave.Filter = "PNG format|*.png"
            objDialogSave.Title = "Save chart to file"
        Else
            objDialogSave.Filter = "Formato PNG|*.png"
            objDialogSave.Title = "Salvar imagen de gráfica a disco"
        End If

        If objDialogSave.ShowDialog() = DialogResult.OK Then
            ' The earlier resolution is restored on the line after the save, once Image.Save
            ' returns.
            Resolution = 72
            Image.Save(objDialogSave.FileName(), System.Drawing.Imaging.ImageFormat.Png)
            Resolution = intResolutionPrevious
        End If

    End Sub

    ''' <summary>
    ''' Shared by the value-caption style items, which are told apart by their caption in either
    ''' language, e.g. "Standard" or "Normal" selects STYLECAPTION_STANDARD.
    ''' </summary>
    Private Sub ContextMenu_ValuesStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        ' Any caption not listed here leaves ValuesStyle unchanged. Or evaluates both comparisons,
        ' which is harmless for string tests.
        If S = "Standard" Or S = "Normal" Then
            ValuesStyle = STYLECAPTION.STYLECAPTION_STANDARD
        ElseIf S = "Rounded square" Or S = "Enmarcado" Then
            ValuesStyle = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE
        End If
    End Sub

    ''' <summary>
    ''' Maps the clicked item's caption in either language to a caption location, e.g. "Smart" or
    ''' "Inteligente" selects smart placement. Other captions change nothing.
    ''' </summary>
    Private Sub ContextMenu_ValuesLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Default" Or S = "Normal" Then
            ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
        ElseIf S = "Inside" Or S = "Interior" Then
            ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
        ElseIf S = "Smart" Or S = "Inteligente" Then
            ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
        End If
    End Sub

    ''' <summary>
    ''' Each of the following one-line handlers flips a single Boolean property, so a second click
    ''' on the same item undoes the first.
    ''' </summary>
    Private Sub ContextMenu_Values_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowValues = Not ShowValues
    End Sub

    Private Sub ContextMenu_RemarkMaximum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MarkHighest = Not MarkHighest
    End Sub

    Private Sub ContextMenu_RemarkMinimum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MarkLowest = Not MarkLowest
    End Sub

    Private Sub ContextMenu_ShowLegend_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowLegend = Not ShowLegend
    End Sub

    Private Sub ContextMenu_ShowDataTable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowDataTable = Not ShowDataTable
    End Sub

    Private Sub ContextMenu_ShowXAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowDividerX = Not ShowDividerX
    End Sub

    ''' <summary>
    ''' Toggles only whether the Y-axis dividers are shown. Their count is set by the separate
    ''' prompt handler below.
    ''' </summary>
    Private Sub ContextMenu_ToggleShowYAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        YAxisShowDividers = Not YAxisShowDividers
    End Sub

    ''' <summary>
    ''' Despite its name, this handler sets the number of Y-axis dividers instead of toggling them.
    ''' The prompt tells the user that 0 hides them and 10 is recommended.
    ''' </summary>
    Private Sub ContextMenu_ShowYAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter number of Y-Axis dividers (0=hide, 10=recommended)", "Change Y-Axis dividers count", YAxisDividersCount)
        Else
            S = InputBox("Introduzca el número de divisores en el eje Y (0=ocultar eje, 10=recomendado)", "Cambiar número de divisores en el eje Y", YAxisDividersCount)
        End If
        ' IsNumeric rejects the empty string from Cancel and non-numeric text. A numeric string is
        ' converted implicitly when assigned to the property.
        If IsNumeric(S) Then YAxisDividersCount = S
    End Sub

    ''' <summary>
    ''' Prompts for the X-axis divider count. The prompt says 0 means one divider per item, and the
    ''' value is accepted only when numeric.
    ''' </summary>
    Private Sub ContextMenu_XAxisDividersCount_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter number of X-Axis dividers (0=one for each item)", "Change X-Axis dividers count", XAxisDividersCount)
        Else
            S = InputBox("Introduzca el número de divisores en el eje X (0=uno para cada elemento)", "Cambiar número de divisores en el eje X", XAxisDividersCount)
        End If
        If IsNumeric(S) Then XAxisDividersCount = S
    End Sub

    Private Sub ContextMenu_ShowXAxisItems_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowItemsLegend = Not ShowItemsLegend
    End Sub

    Private Sub ContextMenu_ShowLegendInDatatable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowLegendInDataTable = Not ShowLegendInDataTable
    End Sub

    Private Sub ContextMenu_ShowXAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowXAxis = Not ShowXAxis
    End Sub

    ''' <summary>
    ''' Maps eight captions in each language to legend positions. There is no middle/center entry,
    ''' so no caption selects a centered legend.
    ''' </summary>
    Private Sub ContextMenu_LegendAlignment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Align top/left" Or S = "Alinear arriba/izquierda" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT
        ElseIf S = "Align top/center" Or S = "Alinear arriba/centro" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
        ElseIf S = "Align top/right" Or S = "Alinear arriba/derecha" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT
        ElseIf S = "Align middle/left" Or S = "Alinear mitad/izquierda" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
        ElseIf S = "Align middle/right" Or S = "Alinear mitad/derecha" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
        ElseIf S = "Align bottom/left" Or S = "Alinear abajo/izquierda" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
        ElseIf S = "Align bottom/center" Or S = "Alinear abajo/centro" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
        ElseIf S = "Align bottom/right" Or S = "Alinear abajo/derecha" Then
            LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
        End If
    End Sub

    ''' <summary>
    ''' Maps the data-table alignment captions to StringAlignment: left gives Near, center gives
    ''' Center and right gives Far.
    ''' </summary>
    Private Sub ContextMenu_DataTableAlignment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Align values to the left" Or S = "Alinear valores a la izquierda" Then
            ValuesAlignment = StringAlignment.Near
        ElseIf S = "Align values to the center" Or S = "Alinear valores al centro" Then
            ValuesAlignment = StringAlignment.Center
        ElseIf S = "Align values to the right" Or S = "Alinear valores a la derecha" Then
            ValuesAlignment = StringAlignment.Far
        End If
    End Sub

    Private Sub ContextMenu_YAxisRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        YAxisLabelsRotated = Not YAxisLabelsRotated
    End Sub

    Private Sub ContextMenu_XAxisRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        XAxisLabelsRotated = Not XAxisLabelsRotated
    End Sub

    Private Sub ContextMenu_XAxisRotate90_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        XAxisLabelsRotated90 = Not XAxisLabelsRotated90
    End Sub


    ''' <summary>
    ''' Switches the X axis back to automatic scaling. The stored fixed minimum and maximum stay as
    ''' they were.
    ''' </summary>
    Private Sub ContextMenu_XAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC
    End Sub

    ''' <summary>
    ''' Asks for a fixed X-axis range as "min,max", prefilled with the current pair, e.g.
    ''' "-500,1500".
    ''' </summary>
    Private Sub ContextMenu_XAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for X-axis", XAxisScaleMinimum & "," & XAxisScaleMaximum)
        Else
            S = InputBox("Introduzca los valores mínimo y máximo separados por una coma (ejemplo: -500,1500):", "Especificar escala para eje X", XAxisScaleMinimum & "," & XAxisScaleMaximum)
        End If
        ' Input without a comma, including the empty string from Cancel, is ignored. This also
        ' means Parts always has at least two elements below.
        If S.IndexOf(",") >= 0 Then
            ' Split on a comma turns "-500,1500" into {"-500","1500"}. Any third or later part, as
            ' in "1,2,3", is ignored.
            Dim Parts() As String = S.Split(",")
            ' Both parts must be numeric. Otherwise neither limit nor the scale mode changes.
            If IsNumeric(Parts(0)) AndAlso IsNumeric(Parts(1)) Then
                XAxisScaleMinimum = Parts(0)
                XAxisScaleMaximum = Parts(1)
                ' The mode becomes fixed only after both limits have been written, so fixed
                ' scaling never starts from a half-updated pair.
                XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            End If
        End If
    End Sub

    Private Sub ContextMenu_YAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC
    End Sub

    ''' <summary>
    ''' Mirror of the X-axis fixed-scale handler for the Y axis: "min,max" input, both parts
    ''' numeric, then fixed mode.
    ''' </summary>
    Private Sub ContextMenu_YAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for Y-axis", YAxisScaleMinimum & "," & YAxisScaleMaximum)
        Else
            S = InputBox("Introduzca los valores mínimo y máximo separados por una coma (ejemplo, -500,1500):", "Especificar escala para eje Y", YAxisScaleMinimum & "," & YAxisScaleMaximum)
        End If
        If S.IndexOf(",") >= 0 Then
            Dim Parts() As String = S.Split(",")
            If IsNumeric(Parts(0)) AndAlso IsNumeric(Parts(1)) Then
                YAxisScaleMinimum = Parts(0)
                YAxisScaleMaximum = Parts(1)
                YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            End If
        End If
    End Sub



    ''' <summary>
    ''' Toggles shadow casting. The two handlers that follow toggle the colored and smooth variants
    ''' independently of this switch.
    ''' </summary>
    Private Sub ContextMenu_CastShadows_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        CastShadows = Not CastShadows
    End Sub

    Private Sub ContextMenu_ToggleColoredShadows_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShadowColored = Not ShadowColored
    End Sub

    Private Sub ContextMenu_ToggleShadowsSmooth_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShadowSmooth = Not ShadowSmooth
    End Sub

    ''' <summary>
    ''' Sets the fill style outright instead of toggling it, so this item and the gradient item
    ''' behave as an either-or pair.
    ''' </summary>
    Private Sub ContextMenu_SolidColors_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSolidColors = True
    End Sub

    ''' <summary>
    ''' The counterpart of the solid-colors item: it turns gradient filling on by clearing
    ''' ShowSolidColors.
    ''' </summary>
    Private Sub ContextMenu_GradientFill_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSolidColors = False
    End Sub

    Private Sub ContextMenu_3dSurface_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSurface3d = Not ShowSurface3d
    End Sub

    ''' <summary>
    ''' Maps the wall captions in either language to a wall style, e.g. "Wire box" or "Alambre"
    ''' selects STYLEWALLS_BOXED.
    ''' </summary>
    Private Sub ContextMenu_WallStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Hidden" Or S = "Ocultas" Then
            WallStyle = STYLEWALLS.STYLEWALLS_NOWALLS
        ElseIf S = "Wire box" Or S = "Alambre" Then
            WallStyle = STYLEWALLS.STYLEWALLS_BOXED
        ElseIf S = "Visible" Or S = "Visibles" Then
            WallStyle = STYLEWALLS.STYLEWALLS_VISIBLE
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a picture file and loads it as the grid background. The filter and
    ''' prompts here are English in either language mode.
    ''' </summary>
    Private Sub ContextMenu_GridBackgroundImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objDialogOpen As OpenFileDialog = New OpenFileDialog()
        objDialogOpen.Filter = "Pictures (*.gif,*.jpg,*.png,*.bmp,*.tif)|*.gif;*.jpg;*.png;*.bmp;*.tif"
        ' The dialog refuses names of files that do not exist, so the path passed to FromFile
        ' below is one that existed when the user picked it.
        objDialogOpen.CheckFileExists = True
        If objDialogOpen.ShowDialog() = DialogResult.OK Then
            ' Cancelling the dialog leaves the current background image in place.
            GridBackgroundImage = System.Drawing.Image.FromFile(objDialogOpen.FileName())
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a transparency percentage. This handler checks only that the entry is numeric,
    ''' and the 0-100 range appears only in the prompt text.
    ''' </summary>
    Private Sub ContextMenu_GridBackgroundImageTransparency_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter the transparency percentage of image (0-100)", "Specify transparency percentage for grid's background image", GridBackgroundImageTransparency)
        Else
            S = InputBox("Introduzca el porcentaje de transparencia para la imagen de fondo de la rejilla (0-100)", "Especificar transparencia de imagen", GridBackgroundImageTransparency)
        End If
        If IsNumeric(S) Then GridBackgroundImageTransparency = S
    End Sub

    ''' <summary>
    ''' Maps background captions to wall back styles. The Spanish vertical-gradient caption is
    ''' matched as "Gradente vertical", so only that exact caption selects the plain gradient.
    ''' </summary>
    Private Sub ContextMenu_GridStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Transparent" Or S = "Transparente" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT
        ElseIf S = "Bands pattern" Or S = "Bandas" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS
        ElseIf S = "Chess pattern" Or S = "Efecto ajedrez" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_CHESS
        ElseIf S = "Vertical gradient" Or S = "Gradente vertical" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT
        ElseIf S = "Vertical gradient (inverted)" Or S = "Gradiente vertical (invertido)" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT_INVERTED
        End If
    End Sub

    ''' <summary>
    ''' Maps point-marker captions in either language to circle, rectangle or triangle styles.
    ''' </summary>
    Private Sub ContextMenu_PointStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Circles" Or S = "Círculos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_CIRCLE
        ElseIf S = "Squares" Or S = "Cuadrados" Then
            PointStyle = STYLEPOINT.STYLEPOINT_RECTANGLE
        ElseIf S = "Triangles" Or S = "Triángulos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_TRIANGLE
        End If
    End Sub

    ''' <summary>
    ''' Prompts for the X slant factor, prefilled with the current value, and assigns it only if
    ''' numeric.
    ''' </summary>
    Private Sub ContextMenu_SlantX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter the slant X factor", "Specify X rotation for chart", SlantX)
        Else
            S = InputBox("Introduzca el factor de rotación X", "Especificar rotación X", SlantX)
        End If
        If IsNumeric(S) Then SlantX = S
    End Sub

    ''' <summary>
    ''' Prompts for the shadow distance, showing the m_intShadowOffset field as the default but
    ''' writing through the ShadowOffset property.
    ''' </summary>
    Private Sub ContextMenu_ShadowsDistance_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter the distance of the shadow", "Shadow distance", m_intShadowOffset)
        Else
            S = InputBox("Introduzca la distancia de la sombra", "Distancia de sombra", m_intShadowOffset)
        End If
        If IsNumeric(S) Then ShadowOffset = S
    End Sub

    Private Sub ContextMenu_SlantY_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter the slant Y factor", "Specify Y rotation for chart", SlantY)
        Else
            S = InputBox("Introduzca el factor de rotación Y", "Especificar rotación Y", SlantY)
        End If
        If IsNumeric(S) Then SlantY = S
    End Sub

    ''' <summary>
    ''' Prompts for the 3D thickness of cylinder and column charts. The English caption "Specify
    ''' grosor" is shown as written.
    ''' </summary>
    Private Sub ContextMenu_Thickness_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter thickness for cylinder and column charts (only 3D)", "Specify grosor", Thickness)
        Else
            S = InputBox("Introduzca el grosor para las gráficas de cilindros y columnas (3D)", "Especificar grosor", Thickness)
        End If
        If IsNumeric(S) Then Thickness = S
    End Sub

    Private Sub ContextMenu_Depth_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter depth for doughnut and pie charts (only 3D)", "Specify depth", Depth)
        Else
            S = InputBox("Introduzca la profundidad para las gráficas tarta y doughnut (sólo 3D)", "Especificar profundidad", Depth)
        End If
        If IsNumeric(S) Then Depth = S
    End Sub

    ''' <summary>
    ''' Prompts for the doughnut hole size as a percentage. The 5-95 bounds are stated in the
    ''' prompt, and this handler checks only that the entry is numeric.
    ''' </summary>
    Private Sub ContextMenu_HoleSize_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter size of hole for doughnut charts as a percentage (5-95)", "Specify hole size", HoleSize)
        Else
            S = InputBox("Introduzca el tamaño en porcentage del agujero central para las gráficas doughnut (5-95)", "Especificar tamaño del agujero central", HoleSize)
        End If
        If IsNumeric(S) Then HoleSize = S
    End Sub

    ''' <summary>
    ''' The margin prompts show the backing field (here m_intMarginTop) as the default but assign
    ''' through the property, so any property-side handling applies to the new value.
    ''' </summary>
    Private Sub ContextMenu_TopMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter height of top margin (in pixels):", "Change top margin", m_intMarginTop)
        Else
            S = InputBox("Introduzca el tamaño en pixels del margen superior:", "Cambiar el tamaño del margen superior", m_intMarginTop)
        End If
        ' A numeric entry such as "40" is converted implicitly and assigned as the new top margin
        ' in pixels.
        If IsNumeric(S) Then MarginTop = S
    End Sub

    Private Sub ContextMenu_BottomMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter height of bottom margin (in pixels):", "Change bottom margin", m_intMarginBottom)
        Else
            S = InputBox("Introduzca el tamaño en pixels del margen inferior:", "Cambiar el tamaño del margen inferior", m_intMarginBottom)
        End If
        If IsNumeric(S) Then MarginBottom = S
    End Sub

    ''' <summary>
    ''' Same pattern for the right margin. Non-numeric input and Cancel leave it unchanged.
    ''' </summary>
    Private Sub ContextMenu_RightMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter width of right margin (in pixels):", "Change right margin", m_intMarginRight)
        Else
            S = InputBox("Introduzca el tamaño en pixels del margen derecho:", "Cambiar el tamaño del margen derecho", m_intMarginRight)
        End If
        If IsNumeric(S) Then MarginRight = S
    End Sub

#End Region

End Class
