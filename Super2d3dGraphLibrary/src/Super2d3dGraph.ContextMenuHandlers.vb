' Implements the chart control's context-menu actions. Each handler flips a setting, sets a fixed
' value, or reads a value from a color dialog, a text prompt, a file dialog or the caption of the
' clicked MenuItem, then writes it to a property or field of Super2d3dGraph. Many handlers then
' call m_RefreshGraph(True), but only when m_blnAutoRefresh is False. Caption-driven handlers
' accept both an English and a Spanish caption for each choice, and prompts pick their wording
' from m_BultInDialogLanguage. Export handlers share one sequence: remember Resolution, ask for a
' file name, set a temporary resolution, produce the PNG, SVG, GIF or PDF, and restore the old
' Resolution in a Finally block.
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.Drawing.Imaging
Imports System.Security
Imports System.IO

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

    '********************************************
    '********************************************
    'Form's context menu

    'Color of X-Axis
    Private Sub ContextMenu_XAxisColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens the picker preloaded with the current axis color, read from the field
        ' m_XAxisColor, while the chosen color is stored through the XAxisColor property. Cancel
        ' leaves the color unchanged and skips the refresh.
        Dim MyDialog As New ColorDialog
        ' FullOpen shows the custom-color section immediately, so any RGB value can be picked, not
        ' only the basic palette.
        MyDialog.FullOpen = True
        MyDialog.Color = m_XAxisColor
        If MyDialog.ShowDialog() = DialogResult.OK Then
            XAxisColor = MyDialog.Color
            ' The explicit redraw happens only when m_blnAutoRefresh is False. When it is True,
            ' this handler makes no refresh call of its own. The same guard is repeated after most
            ' property changes below.
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Color of border
    Private Sub ContextMenu_BorderColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyDialog As New ColorDialog
        MyDialog.FullOpen = True
        ' Works like the axis color, except that the starting color is read through the
        ' BorderColor property rather than a field.
        MyDialog.Color = Me.BorderColor
        If MyDialog.ShowDialog() = DialogResult.OK Then
            Me.BorderColor = MyDialog.Color
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Change chart's Quality
    Private Sub ContextMenu_Quality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        ' The caption of the clicked item selects the mode, and the English and Spanish captions
        ' map to the same SmoothingMode. These literals must equal the menu captions exactly. A
        ' caption that matches none of them leaves Quality unchanged, but the refresh below still
        ' runs.
        txt = CType(sender, MenuItem).Text
        If txt = "Best (slowest)" Or txt = "Mejor (más lento)" Then
            Me.Quality = SmoothingMode.HighQuality
        ElseIf txt = "High" Or txt = "Alta" Then
            Me.Quality = SmoothingMode.AntiAlias
        ElseIf txt = "Standard" Or txt = "Normal" Then
            Me.Quality = SmoothingMode.Default
        ElseIf txt = "Low (fastest)" Or txt = "Baja (más rápido)" Then
            Me.Quality = SmoothingMode.None
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Change chart's title
    Private Sub ContextMenu_Title_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new title
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' InputBox2 receives the language, the prompt, the caption and the current title as
            ' default text, so pressing OK without editing stores the same title again, trimmed.
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter title:", "Change chart's title", Me.Title)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el título:", "Cambiar el título de la gráfica", Me.Title)
        End If
        ' An empty reply keeps the old title, so the title cannot be cleared through this prompt.
        ' Any other reply has surrounding spaces trimmed before storing; for example, "  Sales "
        ' becomes "Sales".
        If txt <> "" Then
            Me.Title = Trim(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Change chart's data table title
    Private Sub ContextMenu_DataTable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new title for data table
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter datatable's title:", "Change datatable's title", Me.DataTableText)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el título de la tabla de datos:", "Cambiar el título de la tabla de datos", Me.DataTableText)
        End If
        ' As with the chart title, an empty reply leaves the data table text untouched and skips
        ' the refresh.
        If txt <> "" Then
            ' Unlike the chart and axis titles, the data table text is stored untrimmed, so
            ' leading or trailing spaces typed by the user are kept.
            Me.DataTableText = txt

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Change chart's legend title
    Private Sub ContextMenu_Legend_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new title for legend's title
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter legend's title:", "Change legend's title", Me.LegendText)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el título de la leyenda:", "Cambiar el título de la leyenda", Me.LegendText)
        End If
        If txt <> "" Then
            ' The legend text is also stored untrimmed, unlike the axis titles.
            Me.LegendText = txt

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'X-Axis' title
    Private Sub ContextMenu_XAxisTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new title
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter X-Axis' title:", "Change X-Axis' title", Me.XAxisTitle)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el título del eje X:", "Cambiar el título del eje X", Me.XAxisTitle)
        End If
        ' The axis-title handlers follow the chart-title rule: an empty reply keeps the old X-axis
        ' title, and anything else is trimmed before storing.
        If txt <> "" Then
            Me.XAxisTitle = Trim(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Y-Axis' title
    Private Sub ContextMenu_YAxisTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new title
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter Y-Axis' title:", "Change Y-Axis' title", Me.YAxisTitle)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el título del eje Y:", "Cambiar el título del eje Y", Me.YAxisTitle)
        End If
        If txt <> "" Then
            ' Follows the same empty-check-then-trim rule for the Y axis.
            Me.YAxisTitle = Trim(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Z-Axis' title
    Private Sub ContextMenu_ZAxisTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new title
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter Z-Axis' title:", "Change Z-Axis' title", Me.ZAxisTitle)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el título del eje Z:", "Cambiar el título del eje Z", Me.ZAxisTitle)
        End If
        If txt <> "" Then
            ' Follows the same empty-check-then-trim rule for the Z axis.
            Me.ZAxisTitle = Trim(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Save as high quality PNG
    Private Sub ContextMenu_SaveVeryHighQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Resolution is remembered before the dialog opens and is changed only after OK, so
        ' cancelling leaves the control exactly as it was.
        Dim savedlg As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        savedlg.AddExtension = True
        ' With AddExtension on, a name typed without an extension, such as "chart", gets the PNG
        ' extension appended by the dialog.
        savedlg.DefaultExt = "PNG"
        ' Only the filter label and the dialog title depend on m_BultInDialogLanguage; both
        ' branches produce the same PNG file type.
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            savedlg.Filter = "PNG format|*.png"
            savedlg.Title = "Save chart to file"
        Else
            savedlg.Filter = "Formato PNG|*.png"
            savedlg.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If savedlg.ShowDialog() = DialogResult.OK Then
            'Save image to disk
            Me.Resolution = 300
            ' Resolution is 300 only while Me.Image is produced and saved. Finally restores the
            ' remembered dpi even if Save throws, for example on a write-protected path, so the
            ' control keeps its previous Resolution afterwards.
            Try
                Me.Image.Save(savedlg.FileName, ImageFormat.Png)
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save as high quality PNG
    Private Sub ContextMenu_SaveHighQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses the same flow as the 300 dpi export, with 200 as the temporary Resolution.
        Dim savedlg As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        savedlg.AddExtension = True
        savedlg.DefaultExt = "PNG"
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            savedlg.Filter = "PNG format|*.png"
            savedlg.Title = "Save chart to file"
        Else
            savedlg.Filter = "Formato PNG|*.png"
            savedlg.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If savedlg.ShowDialog() = DialogResult.OK Then
            'Save image to disk
            Me.Resolution = 200
            Try
                Me.Image.Save(savedlg.FileName, ImageFormat.Png)
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save as SVG
    Private Sub ContextMenu_SaveSVG_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses the same save-and-restore pattern around Resolution. Here the SVG markup from
        ' CreateSVG(True) is produced while Resolution is 72.
        Dim SaveFileDialog1 As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        SaveFileDialog1.DefaultExt = "SVG"
        SaveFileDialog1.AddExtension = True
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            SaveFileDialog1.Filter = "SVG format|*.svg"
            SaveFileDialog1.Title = "Save chart to file"
        Else
            SaveFileDialog1.Filter = "Formato SVG|*.svg"
            SaveFileDialog1.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Resolution = 72
            Try
                ' File.WriteAllText creates or overwrites the chosen file and writes the markup as
                ' UTF-8 text.
                System.IO.File.WriteAllText(SaveFileDialog1.FileName, Me.CreateSVG(True))
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save as animated GIF
    Private Sub ContextMenu_SaveAnimatedGIF_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The animated GIF export also runs with a temporary Resolution of 72 and restores the old
        ' value afterwards.
        Dim SaveFileDialog1 As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        SaveFileDialog1.DefaultExt = "GIF"
        SaveFileDialog1.AddExtension = True
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            SaveFileDialog1.Filter = "GIF format|*.gif"
            SaveFileDialog1.Title = "Save chart to file"
        Else
            SaveFileDialog1.Filter = "Formato GIF|*.gif"
            SaveFileDialog1.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Resolution = 72
            Try
                ' The object returned by CreateAnimatedGIF is saved straight to the chosen path.
                ' Its arguments are fixed here, so this entry always produces the same animation
                ' setup with the wave style.
                Me.CreateAnimatedGIF(20, 10, False, STYLEANIMATION.STYLEANIMATION_WAVE).Save(SaveFileDialog1.FileName)
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save as standard PNG
    Private Sub ContextMenu_SaveStandardQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This is the lowest of the three PNG options, which use 72, 200 and 300. It follows the
        ' same dialog, try and restore pattern.
        Dim savedlg As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        savedlg.DefaultExt = "PNG"
        savedlg.AddExtension = True
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            savedlg.Filter = "PNG format|*.png"
            savedlg.Title = "Save chart to file"
        Else
            savedlg.Filter = "Formato PNG|*.png"
            savedlg.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If savedlg.ShowDialog() = DialogResult.OK Then
            'Save image to disk
            Me.Resolution = 72
            Try
                Me.Image.Save(savedlg.FileName, ImageFormat.Png)
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save as PDF with very high quality in landscape
    Private Sub ContextMenu_SavePDFHighQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The four PDF entries differ only in the resolution (200 or 72) and the orientation they
        ' pass to m_SavePDF.
        m_SavePDF(200, STYLE_ORIENTATION.ORIENTATION_LANDSCAPE)
    End Sub

    'Save as PDF with very high quality in portrait
    Private Sub ContextMenu_SavePDFPortraitHighQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses the same 200 resolution as the landscape entry, with portrait orientation.
        m_SavePDF(200, STYLE_ORIENTATION.ORIENTATION_PORTRAIT)
    End Sub

    'Save as PDF with standard quality in landscape
    Private Sub ContextMenu_SavePDFStandardQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        m_SavePDF(72, STYLE_ORIENTATION.ORIENTATION_LANDSCAPE)
    End Sub

    'Save as PDF with standard quality in portrait
    Private Sub ContextMenu_SavePDFPortraitStandardQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        m_SavePDF(72, STYLE_ORIENTATION.ORIENTATION_PORTRAIT)
    End Sub

    'Save as PDF
    Private Sub m_SavePDF(ByVal res As Integer, ByVal orientation As STYLE_ORIENTATION)
        ' Shared body of the four PDF menu entries. res becomes Resolution only for the CreatePDF
        ' call, and the previous value is restored in Finally. orientation is passed through
        ' unchanged, and the other two CreatePDF arguments are the same for every entry.
        Dim savedlg As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        savedlg.AddExtension = True
        savedlg.DefaultExt = "PDF"
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            savedlg.Filter = "PDF format|*.pdf"
            savedlg.Title = "Save chart to file"
        Else
            savedlg.Filter = "Formato PDF|*.pdf"
            savedlg.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If savedlg.ShowDialog() = DialogResult.OK Then
            'Save image to disk
            Me.Resolution = res
            Try
                ' WriteAllBytes creates or overwrites the file with the returned bytes. If
                ' CreatePDF or the write throws, the exception leaves this method only after
                ' Resolution has been restored.
                File.WriteAllBytes(savedlg.FileName, Me.CreatePDF(orientation, 50, True))
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save a simplified version of this graph on a PDF file for reporting (high quality)
    Private Sub ContextMenu_SavePDFReportSheetHighQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses the same dialog and Resolution handling as m_SavePDF, but the bytes come from
        ' CreatePDF_ReportSheet and the resolution is fixed at 200. This entry offers no
        ' orientation choice.
        Dim savedlg As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        savedlg.AddExtension = True
        savedlg.DefaultExt = "PDF"
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            savedlg.Filter = "PDF format|*.pdf"
            savedlg.Title = "Save chart to file"
        Else
            savedlg.Filter = "Formato PDF|*.pdf"
            savedlg.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If savedlg.ShowDialog() = DialogResult.OK Then
            'Save image to disk
            Me.Resolution = 200
            Try
                File.WriteAllBytes(savedlg.FileName, Me.CreatePDF_ReportSheet(50))
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Save a simplified version of this graph on a PDF file for reporting (standard quality)
    Private Sub ContextMenu_SavePDFReportSheetStandardQuality_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Standard-quality counterpart of the report-sheet export, using 72 as the temporary
        ' Resolution.
        Dim savedlg As New SaveFileDialog
        Dim dpi As Integer

        'Save original dpi
        dpi = Me.Resolution

        'Dialog for getting the user's filename
        savedlg.AddExtension = True
        savedlg.DefaultExt = "PDF"
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            savedlg.Filter = "PDF format|*.pdf"
            savedlg.Title = "Save chart to file"
        Else
            savedlg.Filter = "Formato PDF|*.pdf"
            savedlg.Title = "Salvar imagen de gráfica a disco"
        End If

        'Save image to disk
        If savedlg.ShowDialog() = DialogResult.OK Then
            'Save image to disk
            Me.Resolution = 72
            Try
                File.WriteAllBytes(savedlg.FileName, Me.CreatePDF_ReportSheet(50))
            Finally
                'Restore original dpi
                Me.Resolution = dpi
            End Try
        End If
    End Sub

    'Change chart's values style
    Private Sub ContextMenu_ValuesStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        ' "Normal" is the Spanish caption paired with "Standard". A caption outside these three
        ' leaves ValuesStyle as it is, but the chart is still refreshed.
        txt = CType(sender, MenuItem).Text
        If txt = "Standard" Or txt = "Normal" Then
            Me.ValuesStyle = STYLECAPTION.STYLECAPTION_STANDARD
        ElseIf txt = "Rounded square" Or txt = "Enmarcado" Then
            Me.ValuesStyle = STYLECAPTION.STYLECAPTION_ROUNDED_SQUARE
        ElseIf txt = "Shadowed" Or txt = "Sombreado" Then
            Me.ValuesStyle = STYLECAPTION.STYLECAPTION_SHADOWED
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Change chart's values location
    Private Sub ContextMenu_ValuesLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Set values location
        txt = CType(sender, MenuItem).Text
        ' Here "Normal" is accepted as the Spanish counterpart of "Default". Each handler compares
        ' only against its own list, so the same word can select different values in different
        ' handlers.
        If txt = "Default" Or txt = "Normal" Then
            Me.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
        ElseIf txt = "Inside" Or txt = "Interior" Then
            Me.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
        ElseIf txt = "Smart" Or txt = "Inteligente" Then
            Me.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show values activated
    Private Sub ContextMenu_Values_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Toggle handlers flip the current property value, so each click alternates the setting,
        ' followed by the same guarded refresh.
        Me.ShowValues = Not Me.ShowValues

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle MarkMax activated
    Private Sub ContextMenu_RemarkMaximum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.MarkHighest = Not Me.MarkHighest

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle MarkMin activated
    Private Sub ContextMenu_RemarkMinimum_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.MarkLowest = Not Me.MarkLowest

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show leyend activated
    Private Sub ContextMenu_ShowLegend_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowLegend = Not Me.ShowLegend

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show data table activated
    Private Sub ContextMenu_ShowDataTable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowDataTable = Not Me.ShowDataTable

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show x-axis dividers
    Private Sub ContextMenu_ShowXAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowDividersX = Not Me.ShowDividersX

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show y-axis dividers
    Private Sub ContextMenu_ToggleShowYAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowDividersY = Not Me.ShowDividersY

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show z-axis dividers
    Private Sub ContextMenu_ToggleShowZAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' For the Z axis, the divider flag is ZAxisShowDividers rather than a ShowDividersZ
        ' property like the X and Y ones.
        Me.ZAxisShowDividers = Not Me.ZAxisShowDividers

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Show y-axis dividers
    Private Sub ContextMenu_ShowYAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new divisor count
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The current count is offered as default text. The prompt describes 0 as hiding the
            ' axis and 10 as the suggested value.
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter number of Y-Axis dividers (0=hide, 10=recommended)", "Change Y-Axis dividers count", Me.YAxisDividersCount)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el número de divisores en el eje Y (0=ocultar eje, 10=recomendado)", "Cambiar número de divisores en el eje Y", Me.YAxisDividersCount)
        End If
        ' Only text accepted by IsNumeric is stored. CLng rounds fractions to the nearest whole
        ' number with ties to even, so "7.6" becomes 8 and "2.5" becomes 2. An empty or
        ' non-numeric reply changes nothing and skips the refresh.
        If IsNumeric(txt) = True Then
            Me.YAxisDividersCount = CLng(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Show z-axis dividers
    Private Sub ContextMenu_ShowZAxisDividers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new divisor count
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter number of Z-Axis dividers (0=hide, 10=recommended)", "Change Z-Axis dividers count", Me.ZAxisDividersCount)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el número de divisores en el eje Z (0=ocultar eje, 10=recomendado)", "Cambiar número de divisores en el eje Z", Me.ZAxisDividersCount)
        End If
        If IsNumeric(txt) = True Then
            ' Applies the same IsNumeric and CLng rule to the Z-axis divider count.
            Me.ZAxisDividersCount = CLng(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Show x-axis dividers
    Private Sub ContextMenu_XAxisDividersCount_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        'Get new divisor count
        If Me.m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' For the X axis, the prompt describes 0 as one divider per item rather than as hiding
            ' the axis.
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Enter number of X-Axis dividers (0=one for each item)", "Change X-Axis dividers count", Me.XAxisDividersCount)
        Else
            txt = MyInputBox.InputBox2(Me.m_BultInDialogLanguage, "Introduzca el número de divisores en el eje X (0=uno para cada elemento)", "Cambiar número de divisores en el eje X", Me.XAxisDividersCount)
        End If
        If IsNumeric(txt) = True Then
            ' Applies the same IsNumeric and CLng conversion as the Y-axis count; for example,
            ' "4.4" stores 4.
            Me.XAxisDividersCount = CLng(txt)

            'Refresh chart
            If m_blnAutoRefresh = False Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    'Toggle show X-axis items legend activated
    Private Sub ContextMenu_ShowXAxisItems_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowItemsLegend = Not Me.ShowItemsLegend

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show legend in datatable
    Private Sub ContextMenu_ShowLegendInDatatable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowLegendInDataTable = Not Me.ShowLegendInDataTable

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle show X-Axis activated
    Private Sub ContextMenu_ShowXAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowXAxis = Not Me.ShowXAxis

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Reverse x-axis plotting
    Private Sub ContextMenu_XAxisReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Direction is kept as a sign. -1 becomes 1, and any other value becomes -1, so after one
        ' click the field always holds 1 or -1.
        If m_XAxisDirection = -1 Then
            m_XAxisDirection = 1
        Else
            m_XAxisDirection = -1
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Reverse y-axis plotting
    Private Sub ContextMenu_YAxisReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses the same sign toggle on the Y-axis direction field.
        If m_YAxisDirection = -1 Then
            m_YAxisDirection = 1
        Else
            m_YAxisDirection = -1
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Reverse z-axis plotting
    Private Sub ContextMenu_ZAxisReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses the same sign toggle on the Z-axis direction field.
        If m_ZAxisDirection = -1 Then
            m_ZAxisDirection = 1
        Else
            m_ZAxisDirection = -1
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Change legend's alignment
    Private Sub ContextMenu_LegendAlignment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        txt = CType(sender, MenuItem).Text
        ' Eight caption pairs are recognised, with no middle/center entry. An unrecognised caption
        ' keeps the current LegendAlignment, but the refresh still runs.
        If txt = "Align top/left" Or txt = "Alinear arriba/izquierda" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT
        ElseIf txt = "Align top/center" Or txt = "Alinear arriba/centro" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
        ElseIf txt = "Align top/right" Or txt = "Alinear arriba/derecha" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT
        ElseIf txt = "Align middle/left" Or txt = "Alinear mitad/izquierda" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
        ElseIf txt = "Align middle/right" Or txt = "Alinear mitad/derecha" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
        ElseIf txt = "Align bottom/left" Or txt = "Alinear abajo/izquierda" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
        ElseIf txt = "Align bottom/center" Or txt = "Alinear abajo/centro" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
        ElseIf txt = "Align bottom/right" Or txt = "Alinear abajo/derecha" Then
            Me.LegendAlignment = STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Change datatable's alignment
    Private Sub ContextMenu_DataTableAlignment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String

        txt = CType(sender, MenuItem).Text
        ' Near, Center and Far correspond to left, center and right for left-to-right text,
        ' matching the captions.
        If txt = "Align values to the left" Or txt = "Alinear valores a la izquierda" Then
            Me.ValuesAlignment = StringAlignment.Near
        ElseIf txt = "Align values to the center" Or txt = "Alinear valores al centro" Then
            Me.ValuesAlignment = StringAlignment.Center
        ElseIf txt = "Align values to the right" Or txt = "Alinear valores a la derecha" Then
            Me.ValuesAlignment = StringAlignment.Far
        End If

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle Y-Axis labels rotation
    Private Sub ContextMenu_YAxisRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.YAxisLabelsRotated = Not Me.YAxisLabelsRotated

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle X-Axis labels rotation
    Private Sub ContextMenu_XAxisRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.XAxisLabelsRotated = Not Me.XAxisLabelsRotated

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Toggle X-Axis labels rotation at 90
    Private Sub ContextMenu_XAxisRotate90_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This flag is separate from XAxisLabelsRotated, and this handler leaves that flag alone,
        ' so both can be set at the same time.
        Me.XAxisLabelsRotated90 = Not Me.XAxisLabelsRotated90

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'X-Axis scaling mode: Automatic
    Private Sub ContextMenu_XAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Switches the X axis back to automatic scaling without touching the stored minimum and
        ' maximum.
        Me.XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Asks for "min,max" with the current limits as default text. When the reply contains a comma
    ''' and its first two parts are numeric, it stores them and switches the X axis to fixed
    ''' scaling. Example: "-500,1500" sets the minimum to -500 and the maximum to 1500, and
    ''' "10,20,30" uses 10 and 20 and ignores the rest. "100" or a cancelled prompt, which returns
    ''' an empty string, changes nothing. This handler makes no m_RefreshGraph call.
    ''' </summary>
    Private Sub ContextMenu_XAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' This uses the Visual Basic runtime InputBox rather than InputBox2; the If only
            ' chooses the wording.
            S = InputBox("Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for X-axis", XAxisScaleMinimum & "," & XAxisScaleMaximum)
        Else
            S = InputBox("Introduzca los valores mínimo y máximo separados por una coma (ejemplo: -500,1500):", "Especificar escala para eje X", XAxisScaleMinimum & "," & XAxisScaleMaximum)
        End If
        If S.IndexOf(",") >= 0 Then
            Dim Parts() As String = S.Split(",")
            ' Both parts are checked before either is assigned, so a reply like "abc,5" leaves
            ' both limits and the scale mode untouched. Parts(1) exists because the comma test
            ' above guarantees at least two pieces.
            If Not (IsNumeric(Parts(0)) AndAlso IsNumeric(Parts(1))) Then Exit Sub
            ' The text parts are assigned directly and converted implicitly to the property types.
            XAxisScaleMinimum = Parts(0)
            XAxisScaleMaximum = Parts(1)
            ' The mode is switched only after both limits have been set.
            XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If
    End Sub

    ''' <summary>
    ''' Sets the Y axis back to automatic scaling. Unlike the X-axis version, it has no
    ''' m_RefreshGraph call.
    ''' </summary>
    Private Sub ContextMenu_YAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC
    End Sub

    ''' <summary>
    ''' Applies the same parsing and validation as the X-axis fixed scale to the Y-axis limits,
    ''' switching YAxisScaleMode to fixed only after both are stored.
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
            If Not (IsNumeric(Parts(0)) AndAlso IsNumeric(Parts(1))) Then Exit Sub
            YAxisScaleMinimum = Parts(0)
            YAxisScaleMaximum = Parts(1)
            YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
        End If
    End Sub



    ''' <summary>
    ''' The shadow, fill, surface, wall, grid and point handlers from here on write their property
    ''' and return without calling m_RefreshGraph.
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

    Private Sub ContextMenu_SolidColors_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Solid and gradient filling share one Boolean. This entry sets ShowSolidColors to True
        ' and the gradient entry sets it to False, so clicking either one again has no further
        ' effect.
        ShowSolidColors = True
    End Sub

    Private Sub ContextMenu_GradientFill_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSolidColors = False
    End Sub

    Private Sub ContextMenu_3dSurface_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSurface = Not ShowSurface
    End Sub

    Private Sub ContextMenu_WallStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Maps the English or Spanish caption to a wall style. An unrecognised caption leaves
        ' WallStyle as it is.
        Dim S As String = CType(sender, MenuItem).Text
        If S = "Hidden" Or S = "Ocultas" Then
            WallStyle = STYLEWALLS.STYLEWALLS_NOWALLS
        ElseIf S = "Wire box" Or S = "Alambre" Then
            WallStyle = STYLEWALLS.STYLEWALLS_BOXED
        ElseIf S = "Visible" Or S = "Visibles" Then
            WallStyle = STYLEWALLS.STYLEWALLS_VISIBLE
        End If
    End Sub

    Private Sub ContextMenu_GridBackgroundImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The filter has one combined entry for five image extensions. With CheckFileExists on,
        ' the dialog rejects names of files that do not exist.
        Dim objDialogOpen As OpenFileDialog = New OpenFileDialog()
        objDialogOpen.Filter = "Pictures (*.gif,*.jpg,*.png,*.bmp,*.tif)|*.gif;*.jpg;*.png;*.bmp;*.tif"
        objDialogOpen.CheckFileExists = True
        If objDialogOpen.ShowDialog() = DialogResult.OK Then
            ' Image.FromFile keeps the file open for as long as the image exists. A file that is
            ' not a valid image raises an OutOfMemoryException here.
            GridBackgroundImage = System.Drawing.Image.FromFile(objDialogOpen.FileName())
        End If
    End Sub

    Private Sub ContextMenu_GridBackgroundImageTransparency_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter the transparency percentage of image (0-100)", "Specify transparency percentage for grid's background image", GridBackgroundImageTransparency)
        Else
            S = InputBox("Introduzca el porcentaje de transparencia para la imagen de fondo de la rejilla (0-100)", "Especificar transparencia de imagen", GridBackgroundImageTransparency)
        End If
        ' Any numeric reply is stored. The 0-100 range shown in the prompt is not checked in this
        ' handler.
        If IsNumeric(S) Then GridBackgroundImageTransparency = S
    End Sub

    Private Sub ContextMenu_GridStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        ' Captions are compared literally, so each Spanish literal must match its menu caption
        ' character for character.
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

    Private Sub ContextMenu_PointStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = CType(sender, MenuItem).Text
        ' Accepts six styles, three outlined and three filled. "Squares" maps to
        ' STYLEPOINT_RECTANGLE, while "Filled Squares" maps to STYLEPOINT_SQUARE_FILLED.
        If S = "Circles" Or S = "Círculos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_CIRCLE
        ElseIf S = "Squares" Or S = "Cuadrados" Then
            PointStyle = STYLEPOINT.STYLEPOINT_RECTANGLE
        ElseIf S = "Triangles" Or S = "Triángulos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_TRIANGLE
        ElseIf S = "Filled Circles" Or S = "Círculos Rellenos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_CIRCLE_FILLED
        ElseIf S = "Filled Squares" Or S = "Cuadrados Rellenos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_SQUARE_FILLED
        ElseIf S = "Filled Triangles" Or S = "Triángulos Rellenos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_TRIANGLE_FILLED
        End If
    End Sub

    Private Sub ContextMenu_SlantX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The current SlantX value is offered as the default. A numeric reply replaces it, and
            ' anything else leaves it unchanged.
            S = InputBox("Enter the slant X factor", "Specify X rotation for chart", SlantX)
        Else
            S = InputBox("Introduzca el factor de rotación X", "Especificar rotación X", SlantX)
        End If
        If IsNumeric(S) Then SlantX = S
    End Sub

    Private Sub ContextMenu_ShadowsDistance_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The default text comes from the field m_intShadowOffset, while the new value is
            ' stored through the ShadowOffset property.
            S = InputBox("Enter the distance of the shadow", "Shadow distance", m_intShadowOffset)
        Else
            S = InputBox("Introduzca la distancia de la sombra", "Distancia de sombra", m_intShadowOffset)
        End If
        If IsNumeric(S) Then ShadowOffset = S
    End Sub

    Private Sub ContextMenu_SlantY_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Applies the same numeric check as SlantX to the Y slant.
            S = InputBox("Enter the slant Y factor", "Specify Y rotation for chart", SlantY)
        Else
            S = InputBox("Introduzca el factor de rotación Y", "Especificar rotación Y", SlantY)
        End If
        If IsNumeric(S) Then SlantY = S
    End Sub

    Private Sub ContextMenu_Thickness_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter thickness for cylinder and column charts (only 3D)", "Specify grosor", Thickness)
        Else
            S = InputBox("Introduzca el grosor para las gráficas de cilindros y columnas (3D)", "Especificar grosor", Thickness)
        End If
        ' Numeric replies are stored as typed; the prompt mentions 3D charts, but this handler
        ' does not check the chart type.
        If IsNumeric(S) Then Thickness = S
    End Sub

    Private Sub ContextMenu_Depth_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter depth for doughnut and pie charts (only 3D)", "Specify depth", Depth)
        Else
            S = InputBox("Introduzca la profundidad para las gráficas tarta y doughnut (sólo 3D)", "Especificar profundidad", Depth)
        End If
        ' Depth is stored from any numeric reply, with no range check here.
        If IsNumeric(S) Then Depth = S
    End Sub

    Private Sub ContextMenu_HoleSize_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            S = InputBox("Enter size of hole for doughnut charts as a percentage (5-95)", "Specify hole size", HoleSize)
        Else
            S = InputBox("Introduzca el tamaño en porcentage del agujero central para las gráficas doughnut (5-95)", "Especificar tamaño del agujero central", HoleSize)
        End If
        ' The 5-95 range in the prompt is not enforced by this handler; any numeric reply is
        ' passed to HoleSize.
        If IsNumeric(S) Then HoleSize = S
    End Sub

    Private Sub ContextMenu_TopMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The default is read from the field m_intMarginTop, while the new value is stored
            ' through the MarginTop property, in pixels according to the prompt.
            S = InputBox("Enter height of top margin (in pixels):", "Change top margin", m_intMarginTop)
        Else
            S = InputBox("Introduzca el tamaño en pixels del margen superior:", "Cambiar el tamaño del margen superior", m_intMarginTop)
        End If
        If IsNumeric(S) Then MarginTop = S
    End Sub

    Private Sub ContextMenu_BottomMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Reads the default from m_intMarginBottom and stores the new value through
            ' MarginBottom, following the same pattern as the top margin.
            S = InputBox("Enter height of bottom margin (in pixels):", "Change bottom margin", m_intMarginBottom)
        Else
            S = InputBox("Introduzca el tamaño en pixels del margen inferior:", "Cambiar el tamaño del margen inferior", m_intMarginBottom)
        End If
        If IsNumeric(S) Then MarginBottom = S
    End Sub

    'Gett subchart where the event was triggered
    Private Function ContextMenu_SelectChart() As Integer
        ' Returns a 1-based index into m_Charts. A valid reply is kept as typed, and any other
        ' reply becomes 1.
        Dim Total As Integer
        Dim i As Integer

        Total = m_Charts.Count
        ' The prompt appears only when there is more than one chart. With 0 or 1 charts, i stays 0
        ' and the range check below turns it into 1, so 1 is returned even when m_Charts is empty.
        If Total > 1 Then
            ' Val reads the leading number and ignores trailing text, so "2x" gives 2, and "abc"
            ' or a cancelled prompt gives 0. A fractional result is rounded when stored in the
            ' Integer i; for example, "2.7" becomes 3.
            i = Val(InputBox(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Select one chart (1-" & Total & ")", "Selecciona la gráfica a personalizar (1-" & Total & ")"), IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Combo chart", "Gráfica combinada"), "1"))
        End If
        ' Anything outside 1 to Total falls back to 1. With 3 charts, for example, "5" or "-1"
        ' both yield 1.
        If i < 1 Or i > Total Then i = 1
        ContextMenu_SelectChart = i
    End Function

    'X-Axis scaling mode: Automatic with bottom anchored at zero
    Private Sub ContextMenu_XAxisScaleAutomaticMinimumZero_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Uses SCALEMODE_AUTOMATIC_MIN_ZERO instead of plain automatic. Unlike the Y-axis
        ' automatic entry above, these three entries keep the guarded refresh.
        Me.XAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Y-Axis scaling mode: Automatic with bottom anchored at zero
    Private Sub ContextMenu_YAxisScaleAutomaticMinimumZero_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

    'Z-Axis scaling mode: Automatic with bottom anchored at zero
    Private Sub ContextMenu_ZAxisScaleAutomaticMinimumZero_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Z axis has only this minimum-zero scaling entry; no fixed-scale or plain automatic
        ' handler for Z appears here.
        Me.ZAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC_MIN_ZERO

        'Refresh chart
        If m_blnAutoRefresh = False Then
            m_RefreshGraph(True)
        End If
    End Sub

End Class
