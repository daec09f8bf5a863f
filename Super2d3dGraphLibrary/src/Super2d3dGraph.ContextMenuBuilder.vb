' Rebuilds the chart control's right-click customization menu from the control's current state, in
' English when m_BultInDialogLanguage is LANG_ENGLISH and in Spanish for any other value. The
' chart-type submenu is generated from the names array, sorted and split into 2D and 3D groups,
' and each entry is enabled or greyed by comparing its chartDimensions value with
' SeriesDimensions. The Zoom submenu is enabled only for a fixed set of XY and XYZ styles, and the
' Save image submenu appears only when m_blnPermisoEscrituraDisco is set. Enabled states and which
' submenus exist are computed once per call, so the method has to run again after the style, the
' series data or those flags change. Most items just wire a click to a ContextMenu_* handler, and
' several items in a group often share one handler.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

#Region "Miembros compartidos privados"
    ''' <summary>
    ''' Builds a brand-new ContextMenu on every call and assigns it to the control, so nothing from
    ''' an earlier build survives. Every label is chosen with IIf against the language setting at
    ''' build time, so a language change only shows up after another call.
    ''' </summary>
    Private Sub m_RefreshContextualMenu()
        'Actualiza el menú contextual, y muestra como seleccionada
        'la opción del tipo de gráfica actual
        Dim enc3D As Boolean
        ' Sorts a copy rather than names itself, because positions in names must stay aligned with
        ' chartDimensions; sorting the original would pair chart names with the wrong dimension
        ' counts.
        Dim strNames() As String = names.Clone()
        ' Stays True until the first name starting with "3D" is met, so only one "3D" submenu is
        ' ever created.
        enc3D = True
        ' Every chart-type entry uses this one delegate, so ContextMenu_Click gets all of those
        ' clicks and only the sender tells it which entry was chosen.
        Dim newEh As EventHandler
        Dim lngNamesCount As Integer    'Número de entradas en el array names
        Dim mnu, mnuHijo, mnuSeries As MenuItem
        ' Read once here, so every chart-type entry is compared against the same series dimension
        ' count.
        Dim lngSeriesDimensions As Integer = SeriesDimensions

        'Si los diálogos estándar no están permitidos, no trabajar
        If Me.m_blnAllowBuiltinDialog = False Then
            ' Leaves whatever menu the control already has (possibly none) untouched; nothing is
            ' cleared or rebuilt while built-in dialogs are disallowed.
            Exit Sub
        End If

        newEh = AddressOf Me.ContextMenu_Click

        ' Replacing the menu object, rather than clearing the old one, is what throws away the
        ' items and enabled states from a previous build.
        Me.ContextMenu = New System.Windows.Forms.ContextMenu()

        With Me.ContextMenu
            'Título del menú contextual
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "--- Customize chart ---", "--- Personalizar gráfica ---"))
            ' Shown as the bold default entry of the menu; it gets no click handler, so it acts
            ' only as a header.
            mnu.DefaultItem = True
            .MenuItems.Add(mnu)

            ' Opciones: título, tipo de gráfico, sólo estilos válidos para los datos
            .MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Title", "Título"), AddressOf Me.ContextMenu_Title_Click)
            ' Built detached and filled with its 2D and 3D children first, then attached to the
            ' top menu after the loop. It still lands right after "Title", because nothing else is
            ' added to the top menu in between.
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Chart type", "Tipo de gráfica"))

            ' 2D/3D
            mnuSeries = mnu.MenuItems.Add("2D")

            ' Sorting gathers names with the same prefix together. The loop below puts every entry
            ' that sorts before the first "3D"-prefixed name under "2D", and that name plus every
            ' later one under "3D".
            Array.Sort(strNames)

            ' UBound gives the last index, so the loop covers every sorted name; an empty names
            ' array adds nothing and leaves the "2D" submenu empty.
            For lngNamesCount = 0 To UBound(strNames)
                ' VB's And evaluates both sides, so Substring(0, 2) runs for every name, not only
                ' before the switch. Each name therefore needs at least two characters.
                If strNames(lngNamesCount).Substring(0, 2) = "3D" And enc3D Then
                    enc3D = False
                    mnuSeries = mnu.MenuItems.Add("3D")
                End If

                ' mnuSeries points at "2D" until the switch, then at "3D", so this line decides
                ' which group the entry joins.
                mnuHijo = mnuSeries.MenuItems.Add(strNames(lngNamesCount), newEh)
                ' Maps the sorted entry back to its position in the unsorted names array, where
                ' its chartDimensions value lives. With duplicate names, IndexOf returns the first
                ' match, so both copies take that entry's dimensions.
                Dim intIndice As Integer = Array.IndexOf(Of String)(names, strNames(lngNamesCount))
                If intIndice >= 0 Then
                    ' Enabled when the chart needs between 2 and SeriesDimensions dimensions, or
                    ' when both counts are exactly 1. With 3 series dimensions, charts needing 2
                    ' or 3 are enabled, while charts needing 1 or 4 are greyed. With 1 series
                    ' dimension, only charts needing 1 are enabled.
                    mnuHijo.Enabled = ((chartDimensions(intIndice) <= lngSeriesDimensions) And (chartDimensions(intIndice) > 1)) Or (lngSeriesDimensions = chartDimensions(intIndice) And lngSeriesDimensions = 1)
                Else
                    ' A name not found in names can never be picked, so it stays visible but
                    ' greyed.
                    mnuHijo.Enabled = False
                End If
            Next lngNamesCount

            ' Attached only now, so the top menu receives the finished chart-type submenu with all
            ' its children and enabled states in place.
            .MenuItems.Add(mnu)

            ' Si hay cálculos adicionales
            mnu = .MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Additional calculation", "Cálculo adicional"))
            ' One entry per additionalCalculations element, all sharing one handler. An empty
            ' array gives UBound -1, the loop adds nothing, and the "Additional calculation"
            ' submenu is left with no entries.
            For lngNamesCount = 0 To UBound(additionalCalculations)
                mnu.MenuItems.Add(additionalCalculations(lngNamesCount), AddressOf Me.ContextMenu_additionalCalculations_Click)
            Next lngNamesCount

            ' Top/right/bottom/left margin
            mnu = .MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Margins", "Márgenes"))
            ' These four margin labels are fixed English text and do not follow the language
            ' setting; each has its own handler.
            mnu.MenuItems.Add("Top margin", AddressOf Me.ContextMenu_TopMargin_Click)
            mnu.MenuItems.Add("Right margin", AddressOf Me.ContextMenu_RightMargin_Click)
            mnu.MenuItems.Add("Bottom margin", AddressOf Me.ContextMenu_BottomMargin_Click)
            mnu.MenuItems.Add("Left margin", AddressOf Me.ContextMenu_LeftMargin_Click)

            ' A "-" caption makes WinForms draw a separator line instead of a clickable item.
            .MenuItems.Add("-")

            ' Tabla de datos
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Datatable", "Tabla de datos"))
            ' The Datatable submenu is built detached, like the chart-type one, and attached once
            ' all its items exist.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide", "Mostrar/ocultar"), AddressOf Me.ContextMenu_ShowDataTable_Click)
            mnu.MenuItems.Add("-")
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Datatable title", "Título de la tabla de datos"), AddressOf Me.ContextMenu_DataTable_Click)
            ' Mostrar/ocultar nombres de elementos en la tabla de datos
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide X-axis items names on datatable", "Mostrar/ocultar nombres de elementos en la tabla de datos"), AddressOf Me.ContextMenu_ShowXAxisItems_Click)
            ' Mostrar/ocultar nombres de series en la tabla de datos
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide series names on datatable", "Mostrar/ocultar nombres de las series en la tabla de datos"), AddressOf Me.ContextMenu_ShowLegendInDatatable_Click)
            mnu.MenuItems.Add("-")
            ' The three alignment entries share one handler, which receives the clicked MenuItem
            ' as sender. Keep their order and captions in step with that handler when adding or
            ' moving items here.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align values to the left", "Alinear valores a la izquierda"), AddressOf Me.ContextMenu_DataTableAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align values to the center", "Alinear valores al centro"), AddressOf Me.ContextMenu_DataTableAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align values to the right", "Alinear valores a la derecha"), AddressOf Me.ContextMenu_DataTableAlignment_Click)
            .MenuItems.Add(mnu)

            ' Leyenda
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Legend", "Leyenda"))
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide", "Mostrar/ocultar"), AddressOf Me.ContextMenu_ShowLegend_Click)
            mnu.MenuItems.Add("-")
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Legend title", "Título de la leyenda"), AddressOf Me.ContextMenu_Legend_Click)
            mnu.MenuItems.Add("-")
            ' Eight legend positions share one handler; there is no middle/center entry, so the
            ' legend cannot be centred over the plot from this menu.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align top/left", "Alinear arriba/izquierda"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align top/center", "Alinear arriba/centro"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align top/right", "Alinear arriba/derecha"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align middle/left", "Alinear mitad/izquierda"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align middle/right", "Alinear mitad/derecha"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align bottom/left", "Alinear abajo/izquierda"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align bottom/center", "Alinear abajo/centro"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Align bottom/right", "Alinear abajo/derecha"), AddressOf Me.ContextMenu_LegendAlignment_Click)
            .MenuItems.Add(mnu)

            ' Marcadores
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Markers", "Marcadores"))
            ' Show/hide has its own handler, while the six marker shapes below the separator share
            ' ContextMenu_PointStyle_Click.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide", "Mostrar/ocultar"), AddressOf Me.ContextMenu_ShowPoints_Click)
            mnu.MenuItems.Add("-")
            ' Filled shapes come first and outline shapes second; all six go to the same handler,
            ' so their order matters if the handler works by position.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Filled Circles", "Círculos Rellenos"), AddressOf Me.ContextMenu_PointStyle_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Filled Squares", "Cuadrados Rellenos"), AddressOf Me.ContextMenu_PointStyle_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Filled Triangles", "Triángulos Rellenos"), AddressOf Me.ContextMenu_PointStyle_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Circles", "Círculos"), AddressOf Me.ContextMenu_PointStyle_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Squares", "Cuadrados"), AddressOf Me.ContextMenu_PointStyle_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Triangles", "Triángulos"), AddressOf Me.ContextMenu_PointStyle_Click)
            .MenuItems.Add(mnu)

            ' Valores
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Values", "Valores"))
            ' "Values" holds a toggle, two nested submenus (Style and Location) and two remark
            ' toggles, all built on mnu and mnuHijo before being attached.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide", "Mostrar/ocultar"), AddressOf Me.ContextMenu_Values_Click)

            ' Opción del estilo: normal, enmarcado, sombreado
            mnuHijo = mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Style", "Estilo"))
            ' Standard, rounded square and shadowed share one style handler.
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Standard", "Normal"), AddressOf Me.ContextMenu_ValuesStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Rounded square", "Enmarcado"), AddressOf Me.ContextMenu_ValuesStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Shadowed", "Sombreado"), AddressOf Me.ContextMenu_ValuesStyle_Click)

            ' Opción de la ubicación: alrededor, interior, inteligente
            mnuHijo = mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Location", "Ubicación"))
            ' Default, inside and smart placement share one location handler.
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Default", "Normal"), AddressOf Me.ContextMenu_ValuesLocation_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Inside", "Interior"), AddressOf Me.ContextMenu_ValuesLocation_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Smart", "Inteligente"), AddressOf Me.ContextMenu_ValuesLocation_Click)

            'Remark maximum/minimum
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Toggle remark maximum", "Marcar/desmarcar valor máximo"), AddressOf Me.ContextMenu_RemarkMaximum_Click)
            ' Maximum and minimum remarks use separate handlers, so each can be toggled on its
            ' own.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Toggle remark minimum", "Marcar/desmarcar valor mínimo"), AddressOf Me.ContextMenu_RemarkMinimum_Click)
            ' Attaches the finished Values submenu to the top menu.
            .MenuItems.Add(mnu)

            ' Eje X
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "X-axis", "Eje X"))
            ' The X-axis submenu holds display toggles, label rotation, divider settings and a
            ' title first, with the three scale modes after the separator.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide", "Mostrar/ocultar"), AddressOf Me.ContextMenu_ShowXAxis_Click)
            mnu.MenuItems.Add("-")
            ' Reversing, 45º rotation and 90º rotation each have their own handler rather than a
            ' shared one.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Reverse direction", "Invertir dirección"), AddressOf Me.ContextMenu_XAxisReverse_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Rotate X-axis labels 45º", "Rotar 45º las etiquetas en el eje X"), AddressOf Me.ContextMenu_XAxisRotate_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Rotate X-axis labels 90º", "Rotar 90º las etiquetas en el eje X"), AddressOf Me.ContextMenu_XAxisRotate90_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide X-axis dividers", "Mostrar/ocultar divisores eje X"), AddressOf Me.ContextMenu_ShowXAxisDividers_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "X-axis dividers count", "Número de divisores en el eje X"), AddressOf Me.ContextMenu_XAxisDividersCount_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "X-axis title", "Título del eje X"), AddressOf Me.ContextMenu_XAxisTitle_Click)
            mnu.MenuItems.Add("-")
            ' Each axis offers the same three scale modes (automatic, automatic with zero minimum,
            ' fixed), each wired to a handler specific to that axis.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Automatic scale", "Escala automática"), AddressOf Me.ContextMenu_XAxisScaleAutomatic_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Automatic scale (0 minimum)", "Escala automática (mínimo 0)"), AddressOf Me.ContextMenu_XAxisScaleAutomaticMinimumZero_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Fixed scale", "Escala fija"), AddressOf Me.ContextMenu_XAxisScaleFixed_Click)
            .MenuItems.Add(mnu)

            ' Eje Y
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Y-axis", "Eje Y"))
            ' The Y-axis submenu has no show/hide entry. Its divider-count item is wired to
            ' ContextMenu_ShowYAxisDividers_Click, and the visibility toggle goes to
            ' ContextMenu_ToggleShowYAxisDividers_Click.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Number of Y-axis dividers", "Número de divisores en el eje Y"), AddressOf Me.ContextMenu_ShowYAxisDividers_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide Y-axis dividers", "Mostrar/ocultar divisores en el eje Y"), AddressOf Me.ContextMenu_ToggleShowYAxisDividers_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Reverse direction", "Invertir dirección"), AddressOf Me.ContextMenu_YAxisReverse_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Rotate Y-axis values", "Rotar etiquetas en el eje Y"), AddressOf Me.ContextMenu_YAxisRotate_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Y-axis title", "Título del eje Y"), AddressOf Me.ContextMenu_YAxisTitle_Click)
            mnu.MenuItems.Add("-")
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Automatic scale", "Escala automática"), AddressOf Me.ContextMenu_YAxisScaleAutomatic_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Automatic scale (0 minimum)", "Escala automática (mínimo 0)"), AddressOf Me.ContextMenu_YAxisScaleAutomaticMinimumZero_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Fixed scale", "Escala fija"), AddressOf Me.ContextMenu_YAxisScaleFixed_Click)
            ' Attaches the finished Y-axis submenu to the top menu.
            .MenuItems.Add(mnu)

            ' Eje Z
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Z-axis", "Eje Z"))
            ' The Z-axis submenu mirrors the Y-axis layout, except that there is no label-rotation
            ' entry and Reverse direction sits after the separator.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Number of Z-axis dividers", "Número de divisores en el eje Z"), AddressOf Me.ContextMenu_ShowZAxisDividers_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide Z-axis dividers", "Mostrar/ocultar divisores en el eje Z"), AddressOf Me.ContextMenu_ToggleShowZAxisDividers_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Z-axis title", "Título del eje Z"), AddressOf Me.ContextMenu_ZAxisTitle_Click)
            mnu.MenuItems.Add("-")
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Reverse direction", "Invertir dirección"), AddressOf Me.ContextMenu_ZAxisReverse_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Automatic scale", "Escala automática"), AddressOf Me.ContextMenu_ZAxisScaleAutomatic_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Automatic scale (0 minimum)", "Escala automática (mínimo 0)"), AddressOf Me.ContextMenu_ZAxisScaleAutomaticMinimumZero_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Fixed scale", "Escala fija"), AddressOf Me.ContextMenu_ZAxisScaleFixed_Click)
            .MenuItems.Add(mnu)

            ' Separates the axis submenus from the selection, zoom and appearance groups.
            .MenuItems.Add("-")

            'Selección
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Selection", "Selección"))

            'Separa los sectores (pieces) de una tarta
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Explode pieces (only pies)", "Separar sectores (sólo tartas)"), AddressOf Me.ContextMenu_ExplodePie_Click)
            ' Splits the pie-only explode action from the four arithmetic operations on the
            ' current selection.
            mnu.MenuItems.Add("-")
            'Multiplica/divide/suma/resta valor a la selección actual
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Multiply", "Multiplicar"), AddressOf Me.ContextMenu_SelectionValueMultiply_Click)
            ' Multiply, divide, add and subtract each have their own handler.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Divide", "Dividir"), AddressOf Me.ContextMenu_SelectionValueDivide_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Add", "Sumar"), AddressOf Me.ContextMenu_SelectionValueAdd_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Subtract", "Restar"), AddressOf Me.ContextMenu_SelectionValueSubtract_Click)
            .MenuItems.Add(mnu)

            'Zoom
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Zoom", "Ampliar"))
            ' The toggle, zoom in, zoom out and restore each have their own handler; the four zoom
            ' modes follow the separator.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Enable/disable zoom", "Permitir/impedir ampliar"), AddressOf Me.ContextMenu_ZoomToggle)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Zoom in", "Ampliar"), AddressOf Me.ContextMenu_ZoomIn)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Zoom out", "Alejar"), AddressOf Me.ContextMenu_ZoomOut)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Restore", "Restaurar"), AddressOf Me.ContextMenu_ZoomRestore)
            mnu.MenuItems.Add("-")
            'Modos de zoom
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Apply zoom on each axis", "Aplicar ampliación sobre todos los ejes"), AddressOf Me.ContextMenu_ZoomModeBothAxis)
            ' The four zoom modes (all axes, only X, only Y, only Z) each have a distinct handler.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Apply zoom only on X-axis", "Aplicar ampliación sólo sobre el eje X"), AddressOf Me.ContextMenu_ZoomModeOnlyXAxis)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Apply zoom only on Y-axis", "Aplicar ampliación sólo sobre el eje Y"), AddressOf Me.ContextMenu_ZoomModeOnlyYAxis)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Apply zoom only on Z-axis", "Aplicar ampliación sólo sobre el eje Z"), AddressOf Me.ContextMenu_ZoomModeOnlyZAxis)
            ' mnu still refers to the Zoom item after it is attached, so the Enabled value set
            ' next still applies. Greying the parent blocks its whole submenu. The style is read
            ' only now, so after a style change the menu must be rebuilt before Zoom shows the
            ' right state.
            .MenuItems.Add(mnu)
            'Sólo habilita el zoom en gráficos con dos o tres ejes
            mnu.Enabled = (m_lngStyle = STYLE2D3D.STYLE2D_XY) _
                Or (m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME) _
                Or (m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE) _
                Or (m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME) _
                Or (m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE) _
                Or (m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE) _
                Or (m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SCATTER) _
                Or (m_lngStyle = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE) _
                Or (m_lngStyle = STYLE2D3D.STYLE3D_XYZ_LINE)

            ' Colores
            .MenuItems.Add("-")
            ' The Colors submenu groups its colour pickers by the chart part they affect, with
            ' separators between groups; each picker has its own handler.
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Colors", "Colores"))

            ' Random series colours sits apart from the pickers as the only entry that sets
            ' colours without asking for one.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Random series colors", "Colores de series aleatorios"), AddressOf Me.ContextMenu_RandomSeriesColors_Click)

            mnu.MenuItems.Add("-")

            ' Background, border and datatable background colours make up the general-area group.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Background color", "Color de fondo"), AddressOf Me.ContextMenu_BackGroundColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Border color", "Color del borde"), AddressOf Me.ContextMenu_BorderColor_Click)

            ' Color del background del datatable
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Datatable background color", "Color del fondo de la tabla de datos"), AddressOf Me.ContextMenu_DatatableBackgroundColor_Click)

            mnu.MenuItems.Add("-")

            ' Hot spot background and text colours form their own group.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "HotSpot backcolor", "Color de fondo de las etiquetas activas"), AddressOf Me.ContextMenu_HotSpotBackColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "HotSpot text color", "Color del texto de las etiquetas activas"), AddressOf Me.ContextMenu_HotSpotColor_Click)
            mnu.MenuItems.Add("-")

            ' The primary and secondary grid colours are separate entries, so the two can be set
            ' independently.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Grid primay background color", "Color primario para el fondo de rejilla"), AddressOf Me.ContextMenu_PrimaryColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Grid secondary background color", "Color secundario para el fondo de rejilla"), AddressOf Me.ContextMenu_SecondaryColor_Click)
            mnu.MenuItems.Add("-")

            ' Legend text colour and legend background colour are separate entries.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Legend color", "Color de leyenda"), AddressOf Me.ContextMenu_LegendColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Legend background color", "Color de fondo de la leyenda"), AddressOf Me.ContextMenu_LegendBackColor_Click)
            mnu.MenuItems.Add("-")

            ' Values background and text colours go to separate handlers.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Values background color", "Color del fondo de los valores"), AddressOf Me.ContextMenu_ValuesBackgroundColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Values color", "Color de los valores"), AddressOf Me.ContextMenu_ValuesColor_Click)
            mnu.MenuItems.Add("-")

            ' One label-colour entry per axis, each with its own handler.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "X-axis labels color", "Color de las etiquetas del eje X"), AddressOf Me.ContextMenu_XAxisColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Y-axis labels color", "Color de las etiquetas del eje Y"), AddressOf Me.ContextMenu_YAxisColor_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Z-axis labels color", "Color de las etiquetas del eje Z"), AddressOf Me.ContextMenu_ZAxisColor_Click)

            'Color de superficie
            mnu.MenuItems.Add("-")
            ' The surface colour is last and stands alone after a separator.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Surface color", "Color de la superficie"), AddressOf Me.ContextMenu_SurfaceColor_Click)

            ' Attaches the finished Colors submenu to the top menu.
            .MenuItems.Add(mnu)

            ' HotSpots
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "HotSpots", "Etiquetas activas"))
            ' Hot spot visibility and the tracking cross are toggled by separate handlers.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Show/hide", "Mostrar/ocultar"), AddressOf Me.ContextMenu_HotSpot_Click)
            mnu.MenuItems.Add("-")
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Toggle cross", "Conmutar cruz de seguimiento"), AddressOf Me.ContextMenu_HotSpotCross_Click)
            .MenuItems.Add(mnu)

            '4 niveles de calidad
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Quality", "Calidad"))

            ' Four quality levels, from best to lowest, share one handler, so their order and
            ' captions have to match what that handler expects from the sender.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Best (slowest)", "Mejor (más lento)"), AddressOf Me.ContextMenu_Quality_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "High", "Alta"), AddressOf Me.ContextMenu_Quality_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Standard", "Normal"), AddressOf Me.ContextMenu_Quality_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Low (fastest)", "Baja (más rápido)"), AddressOf Me.ContextMenu_Quality_Click)
            .MenuItems.Add(mnu)

            '2 tipos de efectos especiales
            mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Special effects", "Efectos especiales"))

            ' Solid colours and gradient fill each have their own handler rather than one shared
            ' choice handler.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Solid colors (faster)", "Colores sólidos (más rápido)"), AddressOf Me.ContextMenu_SolidColors_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Gradient fill (nicer but slower)", "Gradientes de color (más bonito pero más lento)"), AddressOf Me.ContextMenu_GradientFill_Click)
            mnu.MenuItems.Add("-")

            'Background
            mnuHijo = mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Background fill", "Relleno del fondo"))
            ' One entry per backgroundStyles element, all sharing a handler. An empty array leaves
            ' "Background fill" with no entries, and the captions come straight from the array
            ' without going through the language check.
            For lngNamesCount = 0 To UBound(backgroundStyles)
                mnuHijo.MenuItems.Add(backgroundStyles(lngNamesCount), AddressOf Me.ContextMenu_BackgroundStyle_Click)
            Next lngNamesCount

            'Grid Background
            mnuHijo = mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Grid", "Rejilla"))
            ' The two background-image entries have their own handlers, while the six grid fill
            ' patterns below the separator share ContextMenu_GridStyle_Click.
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Background image", "Imagen de fondo"), AddressOf Me.ContextMenu_GridBackgroundImage_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Background image transparency", "Transparencia de la imagen de fondo"), AddressOf Me.ContextMenu_GridBackgroundImageTransparency_Click)
            mnuHijo.MenuItems.Add("-")
            ' Transparent, solid, bands, chess and the two vertical gradients share one handler,
            ' which receives the clicked MenuItem as sender.
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Transparent", "Transparente"), AddressOf Me.ContextMenu_GridStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Solid", "Color sólido"), AddressOf Me.ContextMenu_GridStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Bands pattern", "Bandas"), AddressOf Me.ContextMenu_GridStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Chess pattern", "Efecto ajedrez"), AddressOf Me.ContextMenu_GridStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Vertical gradient", "Gradiente vertical"), AddressOf Me.ContextMenu_GridStyle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Vertical gradient (inverted)", "Gradiente vertical (invertido)"), AddressOf Me.ContextMenu_GridStyle_Click)

            'Sombras: ON/OFF, color/byn, suavidad, distancia
            mnu.MenuItems.Add("-")
            ' The shadow group holds four entries: visibility, smooth versus solid, distance, and
            ' grey versus coloured, each with its own handler.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Cast shadows (only 2D charts)", "Mostrar/ocultar sombras (sólo gráficas 2D)"), AddressOf Me.ContextMenu_CastShadows_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Toggle smooth/solid shadow", "Cambiar sombra difuminada/sólida"), AddressOf Me.ContextMenu_ToggleShadowsSmooth_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Shadow distance", "Distancia de la sombra"), AddressOf Me.ContextMenu_ShadowsDistance_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Toggle grey/colored shadows", "Cambiar sombras color<->gris"), AddressOf Me.ContextMenu_ToggleColoredShadows_Click)
            mnu.MenuItems.Add("-")

            ' Hole size, thickness and the surface-level toggle each have their own handler.
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Hole size (doughnut)", "Tamaño del agujero central (doughnut)"), AddressOf Me.ContextMenu_HoleSize_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Thickness", "Grosor"), AddressOf Me.ContextMenu_Thickness_Click)
            mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Toggle surface", "Muestra/oculta el nivel de superficie"), AddressOf Me.ContextMenu_3dSurface_Click)
            mnu.MenuItems.Add("-")

            ' Opciones 3D, T3D, XYZ, etc.
            mnuHijo = mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "3D charts", "Gráficas 3D"), AddressOf Me.ContextMenu_CastShadows_Click)

            ' Paredes (sólo PIE, LINE, BAR, COLUMN, AREA)
            mnuSeries = mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "3D walls", "Paredes 3D"))
            ' Hidden, wire box and visible walls share one handler inside the "3D walls" submenu,
            ' which hangs under the "3D charts" entry.
            mnuSeries.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Hidden", "Ocultas"), AddressOf Me.ContextMenu_WallStyle_Click)
            mnuSeries.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Wire box", "Alambre"), AddressOf Me.ContextMenu_WallStyle_Click)
            mnuSeries.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Visible", "Visibles"), AddressOf Me.ContextMenu_WallStyle_Click)

            mnuHijo.MenuItems.Add("-")
            ' Slanted pie and doughnut
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Slant X", "Distorsión X"), AddressOf Me.ContextMenu_SlantX_Click)
            ' The two slant entries have separate handlers, one per direction.
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Slant Y", "Distorsión Y"), AddressOf Me.ContextMenu_SlantY_Click)

            ' Distancia (depth)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Depth (pie and doughnut 3D)", "Produndidad (tarta y doughnut 3D)"), AddressOf Me.ContextMenu_Depth_Click)

            ' Ángulos de rotación de los ejes
            mnuHijo.MenuItems.Add("-")
            ' One rotation-angle entry per axis, each with its own handler; the labels limit them
            ' to XYZ charts.
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "X axis rotation angle (only XYZ charts)", "Ángulo de rotación del eje X (sólo gráficas XYZ)"), AddressOf Me.ContextMenu_XAxisAngle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Y axis rotation angle (only XYZ charts)", "Ángulo de rotación del eje Y (sólo gráficas XYZ)"), AddressOf Me.ContextMenu_YAxisAngle_Click)
            mnuHijo.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Z axis rotation angle (only XYZ charts)", "Ángulo de rotación del eje Z (sólo gráficas XYZ)"), AddressOf Me.ContextMenu_ZAxisAngle_Click)
            ' Attaches the whole Special effects submenu, including its nested "3D charts" branch,
            ' to the top menu.
            .MenuItems.Add(mnu)

            'Animate
            .MenuItems.Add("-")
            ' Added straight to the top menu as a single item, with no submenu.
            .MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Animate", "Animar"), AddressOf ContextMenu_Animate)

            'Guardar imagen
            If m_blnPermisoEscrituraDisco Then
                ' The save submenu is built and attached only when m_blnPermisoEscrituraDisco is
                ' True. Otherwise the menu simply ends after Animate, with no greyed placeholder.
                mnu = New MenuItem(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Save image to file", "Salvar imagen a disco"))
                ' Each PNG resolution has its own handler, unlike the style groups above that
                ' share one handler per group.
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PNG format - very high quality (300 dpi)", "Formato PNG - muy alta calidad (300 ppp)"), AddressOf Me.ContextMenu_SaveVeryHighQuality_Click)
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PNG format - high quality (200 dpi)", "Formato PNG - alta calidad (200 ppp)"), AddressOf Me.ContextMenu_SaveHighQuality_Click)
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PNG format - standard quality (72 dpi)", "Formato PNG - calidad normal (72 ppp)"), AddressOf Me.ContextMenu_SaveStandardQuality_Click)
                mnu.MenuItems.Add("-")
                ' SVG and animated GIF each sit alone between separators, with their own handlers.
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "SVG format (vector)", "Formato SVG (vectorial)"), AddressOf Me.ContextMenu_SaveSVG_Click)
                mnu.MenuItems.Add("-")
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "GIF format (animated)", "Formato GIF (animado)"), AddressOf Me.ContextMenu_SaveAnimatedGIF_Click)
                mnu.MenuItems.Add("-")
                ' PDF comes in three layouts (landscape, portrait and report sheet), each at 200
                ' or 72 dpi, for six distinct handlers.
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PDF format - landscape - high quality (200 dpi)", "Formato PDF - apaisado - alta calidad (200 ppp)"), AddressOf Me.ContextMenu_SavePDFHighQuality_Click)
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PDF format - landscape - standard quality (72 dpi)", "Formato PDF - apaisado - calidad normal (72 ppp)"), AddressOf Me.ContextMenu_SavePDFStandardQuality_Click)
                mnu.MenuItems.Add("-")
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PDF format - portrait - high quality (200 dpi)", "Formato PDF - vertical - alta calidad (200 ppp)"), AddressOf Me.ContextMenu_SavePDFPortraitHighQuality_Click)
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PDF format - portrait - standard quality (72 dpi)", "Formato PDF - vertical - calidad normal (72 ppp)"), AddressOf Me.ContextMenu_SavePDFPortraitStandardQuality_Click)
                mnu.MenuItems.Add("-")
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PDF format - report sheet - high quality (200 dpi)", "Formato PDF - hoja de informe - alta calidad (200 ppp)"), AddressOf Me.ContextMenu_SavePDFReportSheetHighQuality_Click)
                mnu.MenuItems.Add(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "PDF format - report sheet - standard quality (72 dpi)", "Formato PDF - hoja de informe - calidad normal (72 ppp)"), AddressOf Me.ContextMenu_SavePDFReportSheetStandardQuality_Click)
                ' Attached last, so when present the save submenu is always the final entry of the
                ' context menu.
                .MenuItems.Add(mnu)
            End If

        End With

    End Sub


#End Region

End Class
