''' <summary>
''' Draws the layers that go over a finished chart: the selection and the tooltip. It keeps the
''' chart as it was before them, so a changed selection is redrawn without drawing the chart
''' again.
''' </summary>
Public Class AdditionalMarkersManager
    Private m_chart As Super2d3dGraph
    Private m_base As Bitmap

    Public Sub New(ByVal chart As Super2d3dGraph)
        m_chart = chart
    End Sub

    ''' <summary>
    ''' Called when the chart is drawn, just before its selection and tooltip.
    ''' </summary>
    Public Sub DrawAdditionalMarkers()
        If m_base IsNot Nothing Then m_base.Dispose()
        m_base = If(m_chart.Image Is Nothing, Nothing, CType(m_chart.Image.Clone(), Bitmap))
    End Sub

    ''' <summary>
    ''' Puts back the chart kept by DrawAdditionalMarkers and draws the selection and tooltip on
    ''' it. Without a kept chart of the same size, the whole chart is drawn.
    ''' </summary>
    Public Sub QuickRefresh()
        Dim img As Bitmap = m_chart.Image
        If m_base Is Nothing OrElse img Is Nothing OrElse m_base.Size <> img.Size Then
            m_chart.RefreshChart()
            Return
        End If
        Using g As Graphics = Graphics.FromImage(img)
            g.CompositingMode = CompositingMode.SourceCopy
            g.DrawImage(m_base, New Rectangle(0, 0, img.Width, img.Height))
        End Using
        m_chart.RefreshSelectionAndTooltip()
        m_chart.Invalidate()
    End Sub
End Class
