Namespace ImageQuantization

    ''' <summary>
    ''' Reduces an image to at most maxColors colours with an octree: each colour walks down one
    ''' level per bit of red, green and blue, and while there are too many leaves the deepest
    ''' branch is merged into one colour. The result is an 8bpp indexed bitmap whose 256-entry
    ''' palette ends with a transparent entry for fully transparent pixels.
    ''' </summary>
    Public Class OctreeQuantizer
        ''' <summary>
        ''' A branch has up to eight children; a leaf holds the count and the summed R, G and B of
        ''' the colours that reached it, and Index is its palette slot.
        ''' </summary>
        Private Class Node
            Public Children(7) As Node
            Public IsLeaf As Boolean
            Public Count, R, G, B As Long
            Public Index As Integer
        End Class

        Private m_maxColors As Integer
        Private m_maxBits As Integer
        Private m_root As Node
        Private m_leaves As Integer
        Private m_reducible() As List(Of Node)
        Private m_palette As List(Of Color)

        Public Sub New(ByVal maxColors As Integer, ByVal maxColorBits As Integer)
            ' The cap of 255 keeps at least one of the 256 palette entries free for the
            ' transparent entry.
            m_maxColors = Math.Min(maxColors, 255)
            m_maxBits = maxColorBits
        End Sub

        Public Function Quantize(ByVal source As Image) As Bitmap
            Dim w As Integer = source.Width, h As Integer = source.Height
            Dim rect As New Rectangle(0, 0, w, h)
            ' One Integer per pixel in row order; a 32bpp row is exactly 4 * w bytes, so the whole
            ' bitmap copies in one block.
            Dim argb(w * h - 1) As Integer
            Using src As New Bitmap(w, h, PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(src)
                    ' Drawing into a 32bpp ARGB bitmap brings any source pixel format into one
                    ' layout before its pixels are read.
                    g.DrawImage(source, rect)
                End Using
                Dim data As BitmapData = src.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Marshal.Copy(data.Scan0, argb, 0, argb.Length)
                src.UnlockBits(data)
            End Using

            m_root = New Node
            m_leaves = 0
            ' m_reducible(level) holds, in creation order, the branches at that depth that can
            ' still be merged; the root sits at level 0.
            ReDim m_reducible(m_maxBits)
            For i As Integer = 0 To m_maxBits
                m_reducible(i) = New List(Of Node)
            Next
            m_reducible(0).Add(m_root)
            For Each c As Integer In argb
                ' The shift leaves the alpha byte, which is non-zero for any pixel that is not
                ' fully transparent; those pixels add nothing to the tree.
                If (c >> 24) <> 0 Then
                    m_Find(c, True)
                    ' Reducing after each insert keeps the leaf count at or below m_maxColors; one
                    ' merge of k leaves lowers it by k - 1.
                    While m_leaves > m_maxColors
                        m_Reduce()
                    End While
                End If
            Next

            m_palette = New List(Of Color)
            ' The depth-first walk numbers the leaves 0, 1, 2 and so on in child order.
            m_MakePalette(m_root)
            Dim dst As New Bitmap(w, h, PixelFormat.Format8bppIndexed)
            Dim pal As ColorPalette = dst.Palette
            For i As Integer = 0 To pal.Entries.Length - 1
                pal.Entries(i) = If(i < m_palette.Count, m_palette(i), Color.Black)
            Next
            ' At most 255 leaves exist, so the last index never names a colour and can be kept for
            ' transparent pixels.
            pal.Entries(pal.Entries.Length - 1) = Color.Transparent
            dst.Palette = pal

            Dim out As BitmapData = dst.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format8bppIndexed)
            ' Indexed rows are padded to Stride, so pixel (x, y) sits at y * Stride + x.
            Dim bytes(out.Stride * h - 1) As Byte
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    Dim c As Integer = argb(y * w + x)
                    ' Without adding, the walk for an earlier added colour ends at the leaf it was
                    ' counted in or the one it was merged into.
                    bytes(y * out.Stride + x) = CByte(If((c >> 24) = 0, pal.Entries.Length - 1, m_Find(c, False).Index))
                Next
            Next
            Marshal.Copy(bytes, 0, out.Scan0, bytes.Length)
            dst.UnlockBits(out)
            Return dst
        End Function

        ''' <summary>
        ''' The leaf of a colour. When adding, missing nodes are made and the colour is counted in
        ''' its leaf.
        ''' </summary>
        Private Function m_Find(ByVal c As Integer, ByVal add As Boolean) As Node
            Dim r As Integer = (c >> 16) And 255, g As Integer = (c >> 8) And 255, b As Integer = c And 255
            Dim node As Node = m_root
            Dim level As Integer = 0
            While Not node.IsLeaf
                Dim shift As Integer = 7 - level
                ' Level 0 takes the top bit of each channel; for example, r = 200, g = 0 and b =
                ' 255 give bits 1, 0 and 1, so idx = 5.
                Dim idx As Integer = ((r >> shift) And 1) << 2 Or ((g >> shift) And 1) << 1 Or ((b >> shift) And 1)
                If node.Children(idx) Is Nothing Then
                    node.Children(idx) = New Node
                    ' A child at depth m_maxBits becomes a leaf; shallower children are branches
                    ' listed for later reduction.
                    If level + 1 >= m_maxBits Then
                        node.Children(idx).IsLeaf = True
                        m_leaves += 1
                    Else
                        m_reducible(level + 1).Add(node.Children(idx))
                    End If
                End If
                node = node.Children(idx)
                level += 1
            End While
            If add Then
                ' The sums are divided by Count in m_MakePalette to give the leaf's average
                ' colour.
                node.Count += 1 : node.R += r : node.G += g : node.B += b
            End If
            Return node
        End Function

        ''' <summary>
        ''' Merges the children of the last branch on the deepest level that has one. Every deeper
        ''' level is empty, so those children are leaves.
        ''' </summary>
        Private Sub m_Reduce()
            Dim level As Integer = m_maxBits
            While m_reducible(level).Count = 0
                level -= 1
            End While
            ' Taking the last branch of the deepest non-empty list merges the most recently made
            ' branch there.
            Dim node As Node = m_reducible(level)(m_reducible(level).Count - 1)
            m_reducible(level).RemoveAt(m_reducible(level).Count - 1)
            For i As Integer = 0 To 7
                If node.Children(i) IsNot Nothing Then
                    node.Count += node.Children(i).Count
                    node.R += node.Children(i).R : node.G += node.Children(i).G : node.B += node.Children(i).B
                    node.Children(i) = Nothing
                    m_leaves -= 1
                End If
            Next
            node.IsLeaf = True
            ' The merged children were each subtracted above, and the branch now counts as one
            ' leaf.
            m_leaves += 1
        End Sub

        Private Sub m_MakePalette(ByVal node As Node)
            If node.IsLeaf Then
                node.Index = m_palette.Count
                ' Integer division gives each channel's average, rounded down.
                m_palette.Add(Color.FromArgb(CInt(node.R \ node.Count), CInt(node.G \ node.Count), CInt(node.B \ node.Count)))
            Else
                For Each child As Node In node.Children
                    If child IsNot Nothing Then m_MakePalette(child)
                Next
            End If
        End Sub
    End Class

End Namespace
