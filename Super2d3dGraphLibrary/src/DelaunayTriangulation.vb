''' <summary>
''' Delaunay triangulation (Bowyer-Watson) of (x, y, z) points over their x-z plane, y being the
''' height. getPoints gives the triangles as consecutive vertex triplets, each turning
''' anticlockwise in x-z, the winding that the triangle surface chart draws as front faces.
''' </summary>
Public Class DelaunayTriangulation
    Private m_points As New ArrayList
    Private m_triangles As New List(Of Integer())

    Public Sub AssignData(ByVal serie As ArrayList)
        m_points = New ArrayList
        For Each p As Object In serie
            If p IsNot Nothing Then m_points.Add(p)
        Next
    End Sub

    Public Sub DoTriangulation()
        Dim n As Integer = m_points.Count
        Dim x(n + 2), z(n + 2) As Double
        Dim minX, minZ As Double, maxX, maxZ As Double
        minX = Double.MaxValue : minZ = Double.MaxValue : maxX = Double.MinValue : maxZ = Double.MinValue
        For i As Integer = 0 To n - 1
            x(i) = CDbl(m_points(i)(0))
            z(i) = CDbl(m_points(i)(2))
            minX = Math.Min(minX, x(i)) : maxX = Math.Max(maxX, x(i))
            minZ = Math.Min(minZ, z(i)) : maxZ = Math.Max(maxZ, z(i))
        Next
        m_triangles.Clear()
        If n < 3 Then Exit Sub

        ' A triangle far larger than the points holds them all; it goes at the end.
        Dim d As Double = Math.Max(Math.Max(maxX - minX, maxZ - minZ), 1)
        Dim cx As Double = (minX + maxX) / 2, cz As Double = (minZ + maxZ) / 2
        x(n) = cx - 20 * d : z(n) = cz - d
        x(n + 1) = cx : z(n + 1) = cz + 20 * d
        x(n + 2) = cx + 20 * d : z(n + 2) = cz - d
        m_triangles.Add(New Integer() {n, n + 1, n + 2})

        For i As Integer = 0 To n - 1
            ' The triangles whose circumcircle holds the point go; the hole they leave is closed
            ' with triangles from its border edges (those of one bad triangle only) to the point.
            Dim edges As New Dictionary(Of Long, Integer())
            For k As Integer = m_triangles.Count - 1 To 0 Step -1
                Dim t() As Integer = m_triangles(k)
                If m_InCircumcircle(x, z, t, x(i), z(i)) Then
                    m_triangles.RemoveAt(k)
                    For e As Integer = 0 To 2
                        Dim a As Integer = t(e), b As Integer = t((e + 1) Mod 3)
                        Dim key As Long = CLng(Math.Min(a, b)) * (n + 3) + Math.Max(a, b)
                        If edges.ContainsKey(key) Then edges(key) = Nothing Else edges.Add(key, New Integer() {a, b})
                    Next
                End If
            Next
            For Each edge As Integer() In edges.Values
                If edge IsNot Nothing Then m_triangles.Add(New Integer() {edge(0), edge(1), i})
            Next
        Next

        m_triangles.RemoveAll(Function(t) t(0) >= n Or t(1) >= n Or t(2) >= n)
        For Each t As Integer() In m_triangles
            If (x(t(1)) - x(t(0))) * (z(t(2)) - z(t(0))) - (z(t(1)) - z(t(0))) * (x(t(2)) - x(t(0))) < 0 Then
                Dim s As Integer = t(1) : t(1) = t(2) : t(2) = s
            End If
        Next
    End Sub

    Private Shared Function m_InCircumcircle(ByVal x() As Double, ByVal z() As Double, ByVal t() As Integer, ByVal px As Double, ByVal pz As Double) As Boolean
        Dim ax As Double = x(t(0)), az As Double = z(t(0))
        Dim bx As Double = x(t(1)), bz As Double = z(t(1))
        Dim qx As Double = x(t(2)), qz As Double = z(t(2))
        Dim den As Double = 2 * (ax * (bz - qz) + bx * (qz - az) + qx * (az - bz))
        If den = 0 Then Return False
        Dim ux As Double = ((ax * ax + az * az) * (bz - qz) + (bx * bx + bz * bz) * (qz - az) + (qx * qx + qz * qz) * (az - bz)) / den
        Dim uz As Double = ((ax * ax + az * az) * (qx - bx) + (bx * bx + bz * bz) * (ax - qx) + (qx * qx + qz * qz) * (bx - ax)) / den
        Return (px - ux) ^ 2 + (pz - uz) ^ 2 < (ax - ux) ^ 2 + (az - uz) ^ 2
    End Function

    ''' <summary>
    ''' The triangles' vertices, three items a triangle, as the items that AssignData received.
    ''' </summary>
    Public Function getPoints() As ArrayList
        Dim result As New ArrayList
        For Each t As Integer() In m_triangles
            result.Add(m_points(t(0)))
            result.Add(m_points(t(1)))
            result.Add(m_points(t(2)))
        Next
        Return result
    End Function
End Class
