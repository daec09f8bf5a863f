' Builds charts and animations on the control. CreateAnimatedGIF steps the chart through an
' animation with mAnimateOne, quantizes each rendered frame and saves it as a GIF, then splices
' the frames' bytes into one multi-frame GIF stream. SampleChart fills the control's properties
' with random series, colors and a random style. The Animate overloads run mAnimateOne over the
' full 0 to 100 range and differ only in how style and stepping are chosen.
Imports System.Drawing.Imaging

Partial Public Class Super2D3dGraph
    Inherits UserControl

#Region "Sample chart"

    Public Function CreateAnimatedGIF( _
                        ByVal intFrames As Integer, _
                        ByVal intSpeed As Integer, _
                        ByVal blnLoop As Boolean, _
                        ByVal style As STYLEANIMATION _
                    ) As Image

        Dim intIndex As Integer
        Dim newbytes() As Byte
        Dim chartbytes() As Byte
        Dim beginbytes() As Byte
        Dim endbytes() As Byte
        Dim imgOutput As Image

        Dim memOutput As New System.IO.MemoryStream
        Dim memOneImg As New System.IO.MemoryStream
        Dim index As Single = 0
        Dim blnShowValuesAtEnd As Boolean

        ' These fixed bytes are written once, straight after the first frame's 13-byte header, and
        ' only when blnLoop is set.
        ReDim beginbytes(19)
        beginbytes(0) = 33
        beginbytes(1) = 255
        beginbytes(2) = 11
        beginbytes(3) = 78
        beginbytes(4) = 69
        beginbytes(5) = 84
        beginbytes(6) = 83
        beginbytes(7) = 67
        beginbytes(8) = 65
        beginbytes(9) = 80
        beginbytes(10) = 69
        beginbytes(11) = 50
        beginbytes(12) = 46
        beginbytes(13) = 48
        beginbytes(14) = 3
        beginbytes(15) = 1
        beginbytes(16) = 0
        beginbytes(17) = 0
        beginbytes(18) = 0

        ' These bytes are written before every frame, and bytes 4 and 5 hold intSpeed with its low
        ' byte first. Because * binds tighter than And, byte 5 is (intSpeed And 65280) \ 256, so
        ' an intSpeed of 300 gives 44 and 1.
        ReDim endbytes(8)
        endbytes(0) = 33
        endbytes(1) = 249
        endbytes(2) = 4
        endbytes(3) = 9
        endbytes(4) = intSpeed And 255
        endbytes(5) = (intSpeed And 256 * 255) \ 256
        endbytes(6) = 255
        endbytes(7) = 0

        Dim binOut As New System.IO.BinaryWriter(memOutput)

        ' Save previous state
        blnShowValuesAtEnd = m_blnShowValues

        ' The loop runs intFrames + 1 times and index grows by 100 / intFrames each pass, so an
        ' intFrames of 4 draws frames at 0, 25, 50, 75 and 100.
        For intIndex = 0 To intFrames
            ' If values were shown, they are hidden on every frame but the last, so they appear
            ' only when the animation ends and the flag is left True.
            If blnShowValuesAtEnd = True Then
                m_blnShowValues = (intIndex = intFrames)
            End If
            mAnimateOne(index, index, style, 1)
            index += 100 / intFrames
            ' The quantizer reduces each frame before it is saved. memOneImg holds only that
            ' frame's GIF bytes until it is cleared at the end of the pass.
            With New ImageQuantization.OctreeQuantizer(255, 8)
                Using imgFrame As Image = .Quantize(Me.Image)
                    imgFrame.Save(memOneImg, Imaging.ImageFormat.Gif)
                End Using
            End With

            chartbytes = memOneImg.ToArray

            ' Only the first frame contributes its first 13 bytes, and 128 is taken from byte 10
            ' before they are written.
            If intIndex = 0 Then
                chartbytes(10) = chartbytes(10) - 128
                binOut.Write(chartbytes, 0, 13)
                If blnLoop Then binOut.Write(beginbytes, 0, 19)
            End If
            binOut.Write(endbytes, 0, 8)
            ' Every frame is written as three slices in a new order: 10 bytes from offset 789
            ' (after byte 798 is set to 135), then 768 bytes from offset 13, then the rest from
            ' offset 799, which leaves out the frame's final byte.
            chartbytes(798) = 135
            binOut.Write(chartbytes, 789, 10)
            binOut.Write(chartbytes, 13, 768)
            binOut.Write(chartbytes, 799, chartbytes.Length - 800)

            ' A single byte of 59 closes the stream after the last frame.
            If intIndex = intFrames Then
                binOut.Write(CByte(59))
            End If
            memOneImg.SetLength(0)
        Next

        imgOutput = System.Drawing.Image.FromStream(memOutput)
        binOut.Flush()
        ' Just return result
        Return imgOutput

    End Function

    Public Sub SampleChart()

        Dim series() As ArrayList
        Dim colors() As Color
        Dim slegend() As String
        Dim intIndex As Integer
        ' Int(Rnd() * 3) is 0, 1 or 2, so the chart gets one to three series, each holding five
        ' values in [0, 200).
        Dim intItems As Integer = Int(Rnd() * 3)
        ReDim series(0 To intItems)
        ReDim slegend(0 To intItems)
        ReDim colors(0 To intItems)

        For y As Integer = 0 To intItems
            series(y) = New ArrayList
            slegend(y) = "Product " & y
            colors(y) = Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255)
            For x As Integer = 1 To 5
                series(y).Add(Rnd() * 200)
            Next
        Next

        ' Int(Rnd() * 11) yields 0 to 10, so any of the eleven cases can be picked.
        intIndex = Int(Rnd() * 11)
        Select Case intIndex
            Case 0 : Style = STYLE2D3D.STYLE2D_ACUM

            Case 1 : Style = STYLE2D3D.STYLE2D_ACUM_FIXED

            Case 2 : Style = STYLE2D3D.STYLE2D_BAR

            Case 3 : Style = STYLE2D3D.STYLE2D_CYLINDER

            Case 4 : Style = STYLE2D3D.STYLE2D_LINE

            Case 5 : Style = STYLE2D3D.STYLE2D_PYRAMID

            Case 6 : Style = STYLE2D3D.STYLE2D_ROUNDED_BAR

            Case 7 : Style = STYLE2D3D.STYLE2D_STACKED_AREA

            Case 8 : Style = STYLE2D3D.STYLE3D_STACKED_BAR

            Case 9 : Style = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA

            Case 10 : Style = STYLE2D3D.STYLE3D_STACKED_AREA

        End Select
        Title = "Random chart"
        Me.Series = series
        Me.SeriesLegend = slegend
        Me.SeriesColor = colors
        Me.ItemsLegend = New String() {"Item 1", "Item 2", "Item 3", "Item 4", "Item 5"}
        Me.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
        Me.Calculation = CALCULATION.CALCULATION_AVERAGE_SPLINE
        Me.CastShadows = True
        Me.ShadowSmooth = True
        Me.ShadowOffset = 5
        Me.ShowDataTable = False
        Me.ShowLegend = False
        ' The values background uses channels of 190 and up, the back color uses lighter channels
        ' still, and the title color uses channels below 64.
        Me.ValuesBackColor = Color.FromArgb(255, Rnd() * 64 + 190, Rnd() * 64 + 190, Rnd() * 64 + 190)
        Me.BackStyle = STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR
        Me.BackColor = Color.FromArgb(255, Rnd() * 32 + 223, Rnd() * 32 + 223, Rnd() * 32 + 223)
        Me.TitleColor = Color.FromArgb(255, Rnd() * 64, Rnd() * 64, Rnd() * 64)
        Me.HotSpotsEnabled = True
    End Sub

#End Region

    Public Sub Animate()
        ' Stepping defaults to 2.
        Animate(2)
    End Sub

    Public Sub Animate(ByVal stepping As Integer)
        ' Rise or wave is picked with roughly equal odds, and either one runs across the whole 0
        ' to 100 range.
        If Rnd() >= 0.5 Then
            mAnimateOne(0, 100, STYLEANIMATION.STYLEANIMATION_RISE, stepping)
        Else
            mAnimateOne(0, 100, STYLEANIMATION.STYLEANIMATION_WAVE, stepping)
        End If
    End Sub

    Public Sub Animate( _
                 ByVal style As STYLEANIMATION, _
                 ByVal stepping As Integer _
             )
        mAnimateOne(0, 100, style, stepping)
    End Sub

End Class
