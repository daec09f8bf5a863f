' Context-menu handlers of the graph control change the left and right margins, toggle point
' markers and start the animation. The margin handlers prompt in English or Spanish with the
' current pixel value prefilled. They apply only numeric replies through the margin properties and
' redraw explicitly when auto-refresh is off.
#Region "Imports directives"
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel.Design

#End Region 'Imports directives

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Control variables"
#End Region

#Region "Variables to support multilanguage"
#End Region

    ''' <summary>
    ''' Any language other than English gets the Spanish prompt, and the current right margin is
    ''' offered as the default reply.
    ''' </summary>
    Private Sub ContextMenu_RightMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CadenaTemporal As String
        If (m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH) Then
            CadenaTemporal = (MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter width of right margin (in pixels):", "Change right margin", CStr(m_intMarginRight)))
        Else
            CadenaTemporal = (MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en pixels del margen derecho:", "Cambiar el tamaño del margen derecho", CStr(m_intMarginRight)))
        End If
        ' Non-numeric replies leave the margin unchanged; CInt rounds fractional input, so "12.5"
        ' becomes 12 and "13.5" becomes 14.
        If IsNumeric(CadenaTemporal) Then
            MarginRight = CInt(CadenaTemporal)
            ' With auto-refresh off, the graph is redrawn here so the new margin shows.
            If Not (m_blnAutoRefresh) Then m_RefreshGraph(True)
        End If
    End Sub 'ContextMenu_RightMargin_Click

    Private Sub ContextMenu_LeftMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CadenaTemporal As String
        If (m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH) Then
            CadenaTemporal = (MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter width of left margin (in pixels):", "Change left margin", CStr(m_intMarginLeft)))
        Else
            CadenaTemporal = (MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en pixels del margen izquierdo:", "Cambiar el tamaño del margen izquierdo", CStr(m_intMarginLeft)))
        End If
        ' Same rule as the right margin: only numeric input is applied, rounded by CInt.
        If IsNumeric(CadenaTemporal) Then
            MarginLeft = CInt(CadenaTemporal)
            If Not (m_blnAutoRefresh) Then m_RefreshGraph(True)
        End If
    End Sub 'ContextMenu_LeftMargin_Click

#Region "Programs capable of showing or hide points"
    Private Sub ContextMenu_ShowPoints_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Writes back the negation of the current value, so each click flips point visibility.
        ShowPoints = Not (ShowPoints)
        'show or hide points from the refresh graph 
        If Not (m_blnAutoRefresh) Then m_RefreshGraph(True)
    End Sub

#End Region

#Region "Programs capable of starting slide show animations"
    Private Sub ContextMenu_Animate(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes straight to Animate, ignoring sender and event arguments.
        Animate()
    End Sub

#End Region

End Class 'Super2d3dGraph
