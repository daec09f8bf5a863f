' Handles two context menu items of the graph control: one asks for a new left margin width in a
' dialog whose language follows m_BultInDialogLanguage and applies it through the MarginLeft
' property, the other flips ShowPoints.
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits UserControl

    '*****************************************************************************
    '   Variables miembro del control y propiedades creadas
    '*****************************************************************************
#Region "Variables miembro"
#End Region
    '*****************************************************************************
    '                       HANDLERS DE EVENTOS
    '*****************************************************************************
#Region "EventHandlers"


    ' usado para el context menu del margen izquierdo
    Private Sub ContextMenu_LeftMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim resultText As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The current m_intMarginLeft is the default text, so pressing OK unchanged keeps the
            ' same width.
            resultText = InputBox("Enter width of left margin (in pixels):", "Change left margin", m_intMarginLeft)
        Else
            resultText = InputBox("Introduzca el tamaño en pixels del margen izquierdo:", "Cambiar el tamaño del margen izquierdo", m_intMarginLeft)
        End If
        ' Cancel returns an empty string, which IsNumeric rejects, so the margin stays; a value
        ' like 12.6 passes and CInt rounds it to 13.
        If IsNumeric(resultText) Then
            MarginLeft = CInt(resultText)
        End If
    End Sub

    ' usado para el context menu
    Private Sub ContextMenu_ShowPoints_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowPoints = Not Me.ShowPoints
    End Sub

#End Region

End Class
