Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Collections

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ' Éléments propres au graph TableBased, RowBased, ColumnBased
    '########################################################################################################
    ' Paramètres 3D
    ' Affichage des valeurs
    ' Rendu
#Region "draw functions"
    ' |---------------------------------------------------|
    ' |                                       DrawLineGraph3d|
    ' |      Dessine un graphique en ligne(2d)            |
    ' |---------------------------------------------------|
    Private Sub m_DrawLineGraph3d(ByVal r As Rectangle)
        Dim objColor1 As Color, objColor2 As Color, objColor3 As Color, objColor4 As Color   ' Couleurs pour le dégradé
        Dim enuList As IEnumerator
        Dim intItem As Integer      'réservés pour le calcul des couleurs
        Dim intValuesMaxWidth As Integer               ' Espace max. pour un étiquette de valeur
        intValuesMaxWidth = m_intValuesMaxWidth()

        ' With no X points nothing is drawn, not even the grid or the box.
        If m_lngNumX = 0 Then Exit Sub
        ' Initialisations
        Dim lngCnt1 As Long, lngNumS As Long, lngX As Long, lngX2 As Long, lngY As Long, lngY2 As Long
        Dim recF As RectangleF
        ' lngNumS is the last series index, so lngNumS + 1 is the series count. Points sit on
        ' m_lngNumX - 1 gaps: width 400, slant 20 and 5 points give (400 - 20) / 4 = 95 px.
        lngNumS = UBound(m_arrSeries)
        ' Espace horizontal entre deux points de chaque série
        Dim lngwidthX = CLng((r.Width - m_sngSlantX) / Math.Max(m_lngNumX - 1, 1))
        ' Dessine le tracé de la grille
        m_DrawGrid3d_Start(r, lngwidthX, False)
        ' Fixe l'alignement du texte
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap
        ' Pente du l'histogramme
        Dim slantX As Double = m_sngSlantX / (lngNumS + 1), slantY As Double = m_sngSlantY / (lngNumS + 1)
        ' Pour toutes les séries
        For lngCnt1 = lngNumS To 0 Step -1
            ' Début de la ligne
            lngX2 = CLng(r.Left + m_sngSlantX)
            ' Series are stepped back by equal shares of the slant. With slant 20 and 4 series,
            ' series 3 starts 15 px right of r.Left and series 0 at r.Left.
            lngX2 = CLng(lngX2 - (((lngNumS - lngCnt1) + 1) * m_sngSlantX / (lngNumS + 1)))
            '
            lngY2 = CLng(r.Bottom - m_sngSlantY - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height - m_sngSlantY)))
            ' Series 0 gets the full slantY shift and sits nearest the viewer. The loop counts
            ' down, so the back series are drawn first and the front ones overlay them.
            lngY2 = CLng(lngY2 + (((lngNumS - lngCnt1) + 1) * m_sngSlantY / (lngNumS + 1)))
            ' blnHasPrevious tells whether this series has an earlier drawn point yet. previousY
            ' starts at -1 for the caption placement of the first point.
            Dim previousY As Long = 0 - 1 ' previously draw Y
            Dim blnHasPrevious As Boolean = False
            ' Pour tous les points
            intItem = 1
            ' intItem starts at 1 here. The colour ramp and captions get intItem - 1, matching
            ' the 0-based indexes passed by the other drawers.
            enuList = m_arrSeries(CInt(lngCnt1)).GetEnumerator
            While enuList.MoveNext
                ' A point that throws is skipped silently, and x and intItem still move past it.
                Try
                    ' lngY is the height above the axis in pixels. With min -10, range 50, middle
                    ' 10 and 200 px usable: value 15 gives 25/50*200 - 10/50*200 = 100 - 40 = 60.
                    If Not enuList.Current Is Nothing Then
                        ' calcule les couleurs du dégradé
                        m_CalculateColorRampFromItem(lngCnt1, intItem - 1, objColor1, objColor3, objColor2, objColor4, False, 0.2)
                        ' Calcule la position Y
                        lngY = CLng((((enuList.Current - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height - m_sngSlantY)) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY)))
                        ' Dessine le point
                        If blnHasPrevious Then
                            ' Remplit le rectangle
                            recF = New RectangleF(lngX2 - lngwidthX, lngY2 - previousY, lngwidthX, previousY - lngY)
                            ' recF spans from the previous point's x to this point's x. Its top is
                            ' the previous point's screen y and its height, previousY - lngY, goes
                            ' negative when the line rises, so recF.Bottom is always this point's
                            ' screen y.
                            Dim g1 As New Line3dRenderer(_g, recF, CSng(slantX), CSng(slantY), r, objColor1, objColor3)
                        Else
                            ' The first drawn point gets no segment. This one-pixel rectangle only
                            ' places its caption at the point itself.
                            recF = New RectangleF(lngX2 - lngwidthX, lngY2 - lngY, lngwidthX, 1)
                        End If
                        If m_blnShowValues Or m_blnHotSpots Then
                            ' Calcule la position des valeurs
                            Dim v_y As Double = recF.Bottom
                            ' v_y is the point itself. The caption goes 15 px above a rising
                            ' point, or below a falling one, past the slant.
                            Dim v_y2 As Double
                            If lngY > previousY Then
                                v_y2 = recF.Bottom - 15
                            Else
                                v_y2 = recF.Bottom + m_sngSlantY + 15
                            End If
                            ' clamp the value for avoiding too much height for captions
                            If (v_y2 < r.Top) Then
                                ' A caption pushed outside the plot is pulled 25 px back inside
                                ' the top or bottom edge.
                                v_y2 = r.Top + 25
                            ElseIf (v_y2 > r.Bottom) Then
                                v_y2 = r.Bottom - 25
                            End If
                            ' Gestionnaire d'affichage des valeurs
                            m_vcc.AddCaption(New ValueCaption(lngCnt1, intItem - 1, recF.Right, v_y2, enuList.Current, recF.Right, v_y))
                        End If
                        '
                        previousY = lngY
                        blnHasPrevious = True
                    End If
                    ' x and the item index advance for Nothing entries too, so each value keeps
                    ' its slot. previousY is kept, so the next segment starts one slot back at the
                    ' last drawn height.
                    lngX2 = lngX2 + lngwidthX
                    ' Item suivant
                    intItem += 1
                Catch ex As Exception
                    lngX2 = lngX2 + lngwidthX
                    intItem += 1
                End Try
            End While
        Next
        ' This runs only after every series is drawn, and the box is drawn last of all.
        m_DrawGrid3d_End(r)
        ' Dessine la boite
        m_DrawGrid3d_Box(r)
    End Sub
    ' ------------------------------------------------------------------------------------------------
    ' > Cylinder2D
    ' ------------------------------------------------------------------------------------------------
    Private Sub m_DrawCylinderGraph(ByVal r As Rectangle)
        Dim objColor1 As Color, objColor2 As Color, objColor3 As Color, objColor4 As Color          ' Couleurs pour le dégradé
        Dim intItem As Integer              'réservés pour le calcul des couleurs
        Dim sngThickness As Single, objBrush As LinearGradientBrush, strValue
        Dim enuList As IEnumerator
        ' Initialisations
        Dim lngCnt1 As Long, lngNumS As Long, lngX As Long, lngY As Long, sngY As Single
        Dim objRectangle As Rectangle, objPoint As Point, objTextFormat As StringFormat
        ' Each X point owns a slot of r.Width / m_lngNumX. The slot is split between the series to
        ' size each bar.
        If m_lngNumX = 0 Then Exit Sub
        ' Nombre de séries
        lngNumS = UBound(m_arrSeries)
        ' Espace horizontal entre deux séries
        Dim lngwidthX = r.Width / m_lngNumX
        ' Epaisseur des barres
        sngThickness = m_sngCalcThickness(CSng(lngwidthX / (lngNumS + 1)))
        ' Ordonnée de l'axe des X
        lngY = CLng(CDbl(r.Bottom) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
        '
        ' Objet format pour l'affichage des légendes
        objTextFormat = New StringFormat
        objTextFormat.Alignment = StringAlignment.Center
        objTextFormat.LineAlignment = StringAlignment.Center
        objTextFormat.FormatFlags = StringFormatFlags.NoWrap
        ' Paramètres des valeurs/HotSpots
        Dim objValueCaption As ValueCaption
        ' Tracer les ombres par extrusion
        If m_blnShadow Then
            ' Pour toutes les séries
            For lngCnt1 = 0 To lngNumS
                ' Bars start one eighth into the slot and sit side by side by series. Slot 100
                ' with bars 20 wide puts series 2 at r.Left + 40 + 12.5.
                sngY = CSng(CDbl(r.Left) + sngThickness * CDbl(lngCnt1) + lngwidthX * 0.125)
                intItem = 0
                enuList = m_arrSeries(CInt(lngCnt1)).GetEnumerator
                While enuList.MoveNext
                    Try
                        If Not enuList.Current Is Nothing Then
                            ' Couleur
                            m_CalculateColorRampFromItem(CInt(lngCnt1), intItem, objColor1, objColor3, objColor2, objColor4, True, 0.2)
                            ' Calcule la position Y
                            lngX = CLng(((CDbl(enuList.Current) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
                            ' Dessine la barre de l'histogramme
                            If lngX < 0 Then
                                ' A negative height hangs the bar downward from the axis line
                                ' lngY.
                                objRectangle = New Rectangle(CInt(sngY), lngY, CInt(sngThickness), CInt(0 - lngX))
                                ' Shadow colours are swapped between downward and upward bars.
                                m_DrawRectShadow(objRectangle, objColor1, objColor3)
                            Else
                                ' Rectangle Plein
                                If lngX = 0 Then lngX = CLng(1)
                                ' A zero value is drawn 1 px tall so it stays visible and
                                ' clickable.
                                objRectangle = New Rectangle(CInt(sngY), lngY - lngX, CInt(sngThickness), CInt(lngX))
                                m_DrawRectShadow(objRectangle, objColor3, objColor1)
                            End If
                        End If
                        ' This runs for Nothing entries too, so every value keeps its X slot.
                        intItem += 1
                        sngY = sngY + CSng(lngwidthX)
                    Catch ex As Exception
                        intItem += 1
                        sngY = CSng(sngY + lngwidthX)
                    End Try
                End While
            Next
        End If
        ' Pour toutes les series
        For lngCnt1 = 0 To lngNumS
            ' Bars are drawn after all shadows so they cover them.
            sngY = CSng(CDbl(r.Left) + CDbl(sngThickness) * CDbl(lngCnt1) + (CDbl(lngwidthX) * 0.125))
            intItem = 0
            enuList = m_arrSeries(CInt(lngCnt1)).GetEnumerator
            While enuList.MoveNext
                Try
                    If Not enuList.Current Is Nothing Then
                        ' calcule les couleurs du dégradé
                        m_CalculateColorRampFromItem(CInt(lngCnt1), intItem, objColor1, objColor3, objColor2, objColor4, True, 0.2)

                        ' Calcule la position Y
                        lngX = CLng((((CDbl(enuList.Current) - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
                        ' Dessine la barre de l'histogramme
                        If lngX < 0 Then
                            objRectangle = New Rectangle(CInt(sngY), lngY, CInt(sngThickness), CInt(0 - lngX))
                            objBrush = New LinearGradientBrush(objRectangle, objColor3, objColor1, LinearGradientMode.Horizontal)
                            objBrush.SetSigmaBellShape(CSng(0.5))
                            _g.FillRectangle(objBrush, objRectangle)          'Mode 2002
                            objBrush.Dispose()
                        Else
                            ' Rectangle Plein
                            If lngX = 0 Then lngX = CLng(1)
                            objRectangle = New Rectangle(CInt(sngY), lngY - lngX, CInt(sngThickness), CInt(lngX))
                            objBrush = New LinearGradientBrush(objRectangle, objColor3, objColor1, LinearGradientMode.Horizontal)
                            objBrush.SetSigmaBellShape(CSng(0.5))
                            _g.FillRectangle(objBrush, objRectangle)          'Mode 2002
                            objBrush.Dispose()
                        End If
                        ' Ajoute un lisséré noir
                        Using objPen As New Pen(Color.Black, 1)
                            _g.DrawRectangle(objPen, objRectangle)
                        End Using
                        ' Affiche la valeur des points
                        If m_blnShowValues Or m_blnHotSpots Then
                            ' Sauvegarde le rectangle zone pour les réactions souris
                            If lngX < 0 Then
                                ' Below-axis captions go 10 px under the bar's bottom (Top -
                                ' lngX). The anchor is the bottom centre.
                                objValueCaption = New ValueCaption(CInt(lngCnt1), intItem, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - CDbl(lngX) + 10, enuList.Current, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - CDbl(lngX))
                            Else
                                ' Valeur et position ordonnée
                                objValueCaption = New ValueCaption(CInt(lngCnt1), intItem, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - 10, enuList.Current, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top))
                            End If
                            ' Manage mouse caption
                            objValueCaption.AddZoneRectangle(objRectangle)
                            ' The bar rectangle is attached above as the hot-spot zone.
                            m_vcc.AddCaption(objValueCaption)
                        End If
                    End If
                    intItem += 1
                    sngY = CSng(sngY + lngwidthX)
                Catch ex As Exception
                    intItem += 1
                    sngY = CSng(sngY + lngwidthX)
                End Try
            End While
        Next
    End Sub
    ' ------------------------------------------------------------------------------------------------
    ' > Picture2D
    ' ------------------------------------------------------------------------------------------------
    Private Sub m_DrawPictureGraph(ByVal r As Rectangle)
        Dim objColor1 As Color, objColor2 As Color, objColor3 As Color, objColor4 As Color          ' Couleurs pour le dégradé
        Dim intItem As Integer              'réservés pour le calcul des couleurs
        Dim sngThickness As Double, objRectangle As Rectangle
        Dim enuList As IEnumerator
        ' Initialisations
        Dim lngCnt1 As Long, lngNumS As Long, lngX As Long, sngY As Double, lngY As Long, strValue
        ' With no X points this returns before anything is drawn.
        If m_lngNumX = 0 Then Exit Sub
        ' Nombre de séries
        lngNumS = UBound(m_arrSeries)
        ' Espace horizontal entre deux séries
        Dim lngwidthX = CDbl(r.Width / m_lngNumX)
        ' Epaisseur des barres
        sngThickness = lngwidthX * (0.75 / (lngNumS + 1))
        ' Ordonnée de l'axe des X
        lngY = CLng(CDbl(r.Bottom) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
        ' Objet format pour l'affichage des légendes
        Dim p As Point
        Dim objTextFormat = New StringFormat
        objTextFormat.Alignment = StringAlignment.Center
        objTextFormat.LineAlignment = StringAlignment.Center
        objTextFormat.FormatFlags = StringFormatFlags.NoWrap
        ' Paramètres des valeurs/HotSpots
        Dim objValueCaption As ValueCaption
        ' Pour toutes les séries
        For lngCnt1 = 0 To lngNumS
            ' Bars fill 75 % of the slot, starting 12.5 % in. Slot 100 and 3 series give 25 px
            ' bars.
            sngY = CDbl(r.Left) + sngThickness * CDbl(lngCnt1) + CDbl(lngwidthX) * 0.125
            intItem = 0
            enuList = m_arrSeries(CInt(lngCnt1)).GetEnumerator
            While enuList.MoveNext
                Try
                    If Not enuList.Current Is Nothing Then
                        ' couleur à utiliser
                        m_CalculateColorRampFromItem(lngCnt1, intItem, objColor1, objColor3, objColor2, objColor4, True, 0.2)
                        ' Calcule la position Y
                        lngX = CLng(((enuList.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                        If lngX < 0 Then
                            objRectangle = New Rectangle(CInt(sngY), lngY, CInt(sngThickness), CInt(0 - lngX))
                        Else
                            ' Rectangle Plein
                            If lngX = 0 Then lngX = CLng(1)
                            ' m_arrSeriesPictures needs an entry per series. A Nothing entry draws
                            ' no image but still records the caption and hot spot, and an index
                            ' past its end throws and the point is skipped.
                            objRectangle = New Rectangle(CInt(sngY), lngY - lngX, CInt(sngThickness), CInt(lngX))
                        End If
                        ' Dessine l'objet
                        If Not (m_arrSeriesPictures(CInt(lngCnt1)) Is Nothing) Then _g.g.DrawImage(m_arrSeriesPictures(CInt(lngCnt1)), objRectangle)
                        ' Affiche la valeur des points
                        If m_blnShowValues Or m_blnHotSpots Then
                            If lngX < 0 Then
                                objValueCaption = New ValueCaption(lngCnt1, intItem, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - CDbl(lngX) + 10, enuList.Current, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - CDbl(lngX))
                            Else
                                ' Valeur et position ordonnée
                                objValueCaption = New ValueCaption(lngCnt1, intItem, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - 10, enuList.Current, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top))
                            End If
                            ' Manage mouse caption
                            objValueCaption.AddZoneRectangle(objRectangle)
                            m_vcc.AddCaption(objValueCaption)
                        End If
                    End If
                    intItem = intItem + 1
                    sngY = sngY + lngwidthX
                Catch ex As Exception
                    intItem += 1
                    sngY = sngY + lngwidthX
                End Try
            End While
        Next
    End Sub
    ' ------------------------------------------------------------------------------------------------
    ' > Cylinder3D
    ' ------------------------------------------------------------------------------------------------
    Private Sub m_DrawCylinderGraph3D(ByVal r As Rectangle)
        Dim objColor1 As Color, objColor2 As Color, objColor3 As Color, objColor4 As Color        ' Couleurs pour le dégradé
        Dim intItem As Integer        'réservés pour le calcul des couleurs
        Dim enuList As IEnumerator
        ' Initialisations
        Dim lngCnt1 As Long, lngNumS As Integer, lngX As Long, lngY As Long, lngY2 As Long, lngZ As Integer
        Dim sngThickness As Single, sngSlantX As Double, sngSlantY As Double

        If m_lngNumX = 0 Then Exit Sub

        ' Nombre de séries
        lngNumS = UBound(m_arrSeries)
        ' Epaisseur Horizontale de la barre en pixels
        Dim lngwidthX = CLng((r.Width - m_sngSlantX) / (m_lngNumX))
        ' Epaisseur de la barre
        sngSlantX = m_sngCalcThickness(CSng(m_sngSlantX))
        ' Pente en Y
        sngSlantY = m_sngSlantY / (lngNumS + 1)


        ' Dessine le tracé de la grille
        m_DrawGrid3d_Start(r, lngwidthX, True)
        ' Fixe l'alignement du texte
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' Dessine deux fois la série(Un première fois le fond  et une seconde le bord)
        For lngZ = 0 To 1
            ' Dessine du fonds vers la face
            For lngCnt1 = lngNumS To 0 Step -1
                ' Début de la ligne
                lngX = CLng(r.Left + m_sngSlantX)
                ' The same back-to-front stepping as the line chart: series 0 starts at r.Left and
                ' sits lowest.
                lngX = CLng(lngX - (((lngNumS - lngCnt1) + 1) * m_sngSlantX / (lngNumS + 1)))
                '
                lngY = CLng((r.Bottom - m_sngSlantY - ((m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY))))
                lngY = CLng(lngY + (((lngNumS - lngCnt1) + 1) * m_sngSlantY / (lngNumS + 1)))
                ' Pour tous les points de chaque séries de données
                intItem = 0
                ' This chart reads the accumulated series and the accumulated min, range and
                ' middle, not the plain ones.
                enuList = m_arrSeriesAcum(CInt(lngCnt1)).GetEnumerator
                While enuList.MoveNext
                    Try
                        ' Les valeurs nulles ne sont pas affichées
                        If Not enuList.Current Is Nothing Then
                            ' Calcule les couleurs du dégradé
                            m_CalculateColorRampFromItem(CInt(lngCnt1), intItem, objColor1, objColor3, objColor2, objColor4, False, 0.2)
                            ' Calcule la position Y
                            lngY2 = CLng(((CDbl(enuList.Current) - m_dblSeriesMinYAcum) / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY) - (m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY)))
                            ' A zero height becomes 1, so zero values count as non-negative and
                            ' are drawn in the second pass.
                            If lngY2 = 0 Then lngY2 = CLng(1)
                            ' Dessine le point
                            If (lngY2 < 0 And lngZ = 0) Or (lngY2 >= 0 And lngZ > 0) Then
                                Dim rec As RectangleF
                                ' Pass 0 draws only cylinders below the axis and pass 1 the rest.
                                ' The condition above picks the pass for each point.
                                If lngY2 < 0 Then
                                    rec = New RectangleF(lngX, lngY, lngwidthX, 0 - lngY2)
                                    ' m_arrSeriesColor needs an entry for every series index.
                                    Dim cyl As New Cylinder3dRenderer(_g, rec, sngSlantX, CSng(sngSlantY), m_arrSeriesColor(CInt(lngCnt1)))
                                Else
                                    rec = New RectangleF(CInt(lngX), CInt(lngY - lngY2), (lngwidthX), CInt(lngY2))
                                    Dim cyl As New Cylinder3dRenderer(_g, rec, sngSlantX, CSng(sngSlantY), m_arrSeriesColor(CInt(lngCnt1)))
                                End If
                                If m_blnShowValues Or m_blnHotSpots Then
                                    If lngY2 < 0 Then
                                        ' The value is passed as Single. No anchor point or
                                        ' hot-spot zone is attached to these captions.
                                        m_vcc.AddCaption(New ValueCaption(CInt(lngCnt1), intItem, CDbl(rec.Left + rec.Width / 2), CDbl(rec.Top - lngY2 + 10), CSng(enuList.Current)))
                                    Else
                                        m_vcc.AddCaption(New ValueCaption(CInt(lngCnt1), intItem, CDbl(rec.Left + rec.Width / 2), CDbl(rec.Top - 10), CSng(enuList.Current)))
                                    End If
                                End If
                            End If
                        End If
                        '
                        lngX = CLng(CDbl(lngX) + lngwidthX)
                    Catch ex As Exception
                        lngX = CLng(CDbl(lngX) + lngwidthX)
                    End Try
                    ' The item index and x advance even when the point threw.
                    intItem = intItem + 1
                End While
            Next
            '
            If lngZ = 0 Then
                ' This is called between the two passes, so below-axis cylinders are drawn before
                ' it and the others after it.
                m_DrawGrid3d_End(r)
            End If
        Next
        ' Dessine la boite
        m_DrawGrid3d_Box(r)
    End Sub
    ' ------------------------------------------------------------------------------------------------
    ' > RoundedBar2D
    ' ------------------------------------------------------------------------------------------------
    Private Sub m_DrawRoundedBarGraph(ByVal r As Rectangle)
        Dim objColor1 As Color, objColor2 As Color, objColor3 As Color, objColor4 As Color          ' Couleurs pour le dégradé
        Dim intItem As Integer              'réservés pour le calcul des couleurs
        Dim sngThickness As Double, objBrush As LinearGradientBrush, strValue
        Dim enuList As IEnumerator
        ' Initialisations
        Dim lngCnt1 As Long, lngNumS As Long, lngX As Long, sngY As Double, lngY As Long
        Dim objRectangle As Rectangle, objPoint As Point, objTextFormat As StringFormat
        Dim g1 As RoundedRectangle
        If m_lngNumX = 0 Then Exit Sub
        ' Nombre de séries
        lngNumS = UBound(m_arrSeries)
        ' Espace horizontal entre deux séries
        Dim lngwidthX = CDbl(r.Width / m_lngNumX)
        ' Epaisseur des barres
        sngThickness = lngwidthX * (0.75 / (lngNumS + 1))
        ' Ordonnée de l'axe des X
        lngY = CLng(CDbl(r.Bottom) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
        ' Objet format pour l'affichage des légendes
        objTextFormat = New StringFormat
        objTextFormat.Alignment = StringAlignment.Center
        objTextFormat.LineAlignment = StringAlignment.Center
        objTextFormat.FormatFlags = StringFormatFlags.NoWrap
        ' Paramètres des valeurs/HotSpots
        Dim objValueCaption As ValueCaption
        ' Tracer les ombres par extrusion
        If m_blnShadow Then
            ' Pour toutes les séries
            For lngCnt1 = 0 To lngNumS
                ' The shadow pass uses the same geometry as the bar pass below, so each shadow
                ' lines up with its bar.
                sngY = CDbl(r.Left) + sngThickness * CDbl(lngCnt1) + CDbl(lngwidthX) * 0.125
                intItem = 0
                enuList = m_arrSeries(CInt(lngCnt1)).GetEnumerator
                While enuList.MoveNext
                    Try
                        If Not enuList.Current Is Nothing Then
                            m_CalculateColorRampFromItem(CInt(lngCnt1), intItem, objColor1, objColor3, objColor2, objColor4, True, 0.2)
                            ' Calcule la position Y
                            lngX = CLng(((CDbl(enuList.Current) - m_dblSeriesMinY) / m_dblSeriesRangeY * CDbl(r.Height)) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
                            ' Dessine la barre de l'histogramme
                            If lngX < 0 Then
                                objRectangle = New Rectangle(CInt(sngY), lngY, CInt(sngThickness), CInt(0 - lngX))
                                m_DrawRectShadow(objRectangle, objColor1, objColor3)
                            Else
                                ' Rectangle Plein
                                If lngX = 0 Then lngX = CLng(1)
                                objRectangle = New Rectangle(CInt(sngY), lngY - lngX, CInt(sngThickness), CInt(lngX))
                                m_DrawRectShadow(objRectangle, objColor3, objColor1)
                            End If
                        End If
                        intItem += 1
                        sngY = sngY + lngwidthX
                    Catch ex As Exception
                        intItem += 1
                        sngY = sngY + lngwidthX
                    End Try
                End While
            Next
        End If
        ' Pour toutes les séries and RoundedRectangle Class
        For lngCnt1 = 0 To lngNumS
            ' Same layout as the picture chart: bars take 75 % of the slot divided by the series
            ' count.
            sngY = CDbl(r.Left) + (sngThickness) * CDbl(lngCnt1) + CDbl(lngwidthX) * 0.125
            intItem = 0
            enuList = m_arrSeries(CInt(lngCnt1)).GetEnumerator
            While enuList.MoveNext
                Try
                    If Not enuList.Current Is Nothing Then
                        ' calcule les couleurs du dégradé
                        m_CalculateColorRampFromItem(CInt(lngCnt1), intItem, objColor1, objColor3, objColor2, objColor4, True, 0.2) ' Calcul un coefficient d'ombrage de 20 %

                        ' Calcule la position Y
                        lngX = CLng(((CDbl(enuList.Current) - m_dblSeriesMinY) / m_dblSeriesRangeY * CDbl(r.Height)) - (m_dblSeriesMiddleY / m_dblSeriesRangeY * CDbl(r.Height)))
                        ' Dessine la barre de l'histogramme
                        If lngX < 0 Then
                            objRectangle = New Rectangle(CInt(sngY), lngY, CInt(sngThickness), CInt(0 - lngX))
                            objBrush = New LinearGradientBrush(objRectangle, objColor3, objColor1, LinearGradientMode.Horizontal)
                            objBrush.SetSigmaBellShape(CSng(0.5))
                            g1 = New RoundedRectangle(_g, objRectangle, 0.7)
                            g1.Render(Color.Black, objBrush)
                            objBrush.Dispose()
                        Else
                            ' Rectangle Plein
                            If lngX = 0 Then lngX = CLng(1)
                            objRectangle = New Rectangle(CInt(sngY), lngY - lngX, CInt(sngThickness), CInt(lngX))
                            objBrush = New LinearGradientBrush(objRectangle, objColor3, objColor1, LinearGradientMode.Horizontal)
                            objBrush.SetSigmaBellShape(CSng(0.5))
                            g1 = New RoundedRectangle(_g, objRectangle, 0.7)
                            g1.Render(Color.Black, objBrush)
                            objBrush.Dispose()
                        End If
                        ' Affiche la valeur des points
                        If m_blnShowValues Or m_blnHotSpots Then
                            If lngX < 0 Then
                                objValueCaption = New ValueCaption(CInt(lngCnt1), intItem, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - CDbl(lngX) + 10, enuList.Current, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - CDbl(lngX))
                            Else
                                ' Valeur et position ordonnée
                                objValueCaption = New ValueCaption(CInt(lngCnt1), intItem, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top) - 10, enuList.Current, CDbl(objRectangle.Left) + CDbl(objRectangle.Width) / 2, CDbl(objRectangle.Top))
                            End If
                            ' Mets à jour le gestionnaire d'affichage personnalisé/HotSpots
                            objValueCaption.AddZonePath(g1.PATH)
                            ' The hot-spot zone is the rounded outline path, not the bounding
                            ' rectangle.
                            m_vcc.AddCaption(objValueCaption)
                        End If
                    End If
                    intItem += 1
                    sngY = sngY + lngwidthX
                Catch ex As Exception
                    intItem += 1
                    sngY = sngY + lngwidthX
                End Try
            End While
        Next
    End Sub

    ' ------------------------------------------------------------------------------------------------
    ' > Calcul vertical
    ' ------------------------------------------------------------------------------------------------
    Private Sub m_DrawCalculationVertical(ByVal r As Rectangle)
        ' Date-time scatter styles use their own trend drawers. Other calculation styles draw
        ' nothing for them.
        If m_lngStyle = STYLE2D3D.STYLE2D_XY_DATETIME Or m_lngStyle = STYLE2D3D.STYLE2D_XY_LINE_DATETIME Then
            Select Case m_CalculationStyle
                Case CALCULATION.CALCULATION_AVERAGE_SPLINE
                    ' Dessine le calcul
                    m_DrawCalculationAverageSplineScatterDateTime(r)
                Case CALCULATION.CALCULATION_AVERAGE
                    ' Dessine le calcul
                    m_DrawCalculationAverageScatterDateTime(r)
            End Select

        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_XY Or m_lngStyle = STYLE2D3D.STYLE2D_BUBBLE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE Or m_lngStyle = STYLE2D3D.STYLE2D_XY_SPLINE_DEV Then
            ' XY, bubble and spline styles use the 2D trend drawers.
            Select Case m_CalculationStyle
                Case CALCULATION.CALCULATION_AVERAGE_SPLINE
                    ' Dessine le calcul
                    m_DrawCalculationAverageSpline2D(r)
                Case CALCULATION.CALCULATION_AVERAGE
                    ' Dessine le calcul
                    m_DrawCalculationAverage2D(r)
            End Select
        Else
            ' Category charts: Pareto and top line share the average drawer, and top spline shares
            ' the spline drawer. Any calculation style not listed draws nothing.
            Select Case m_CalculationStyle
                Case CALCULATION.CALCULATION_AVERAGE, CALCULATION.CALCULATION_PARETO, CALCULATION.CALCULATION_TOP_LINE
                    m_DrawCalculationAverageVertical(r)
                Case CALCULATION.CALCULATION_AVERAGE_SPLINE, CALCULATION.CALCULATION_TOP_SPLINE
                    m_DrawCalculationAverageSplineVertical(r)
            End Select
        End If
    End Sub


#End Region

End Class
