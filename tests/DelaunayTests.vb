Public Class DelaunayTests

    Public Sub New()
        EmptyVertexList()
    End Sub

    ' Each edge as "low-high" vertex indices, so a repeated or reversed edge shows up as a repeat.
    Private Shared Function UndirectedEdges() As List(Of String)
        Dim found As New List(Of String)
        For J As Integer = 0 To UBound(Edges, 2)
            found.Add(Math.Min(Edges(0, J), Edges(1, J)) & "-" & Math.Max(Edges(0, J), Edges(1, J)))
        Next
        found.Sort()
        Return found
    End Function

    <Fact>
    Public Sub SquareWithCentreGivesFourTrianglesAndEightEdges()
        AddVertex(0, 0)
        AddVertex(100, 0)
        AddVertex(100, 100)
        AddVertex(0, 100)
        AddVertex(50, 50)
        CalculateTriangles()
        Assert.Equal(3, TriangleCount)
        For cnt As Integer = 0 To TriangleCount
            Assert.Contains(4, {Triangle(cnt).vv0, Triangle(cnt).vv1, Triangle(cnt).vv2})
        Next
        Assert.Equal({"0-1", "0-3", "0-4", "1-2", "1-4", "2-3", "2-4", "3-4"}, UndirectedEdges())
        ' C lies just outside the circle through A, B and D, so BD is the diagonal; rounded to whole
        ' numbers, C would fall inside and AC would be taken.
        EmptyVertexList()
        AddVertex(0, 0)
        AddVertex(10, 0)
        AddVertex(12.5F, 5.5F)
        AddVertex(0, 11)
        CalculateTriangles()
        Assert.Equal(12.5F, Vertex(2).x)
        Assert.Equal({"0-1", "0-3", "1-2", "1-3", "2-3"}, UndirectedEdges())
    End Sub

    <Fact>
    Public Sub FewerThanThreePointsGiveNoTriangles()
        AddVertex(0, 0)
        AddVertex(100, 0)
        AddVertex(0, 100)
        CalculateTriangles()
        Assert.Equal(0, TriangleCount)
        EmptyVertexList()
        CalculateTriangles()
        Assert.Equal(-1, TriangleCount)
        Assert.Empty(UndirectedEdges())
        AddVertex(5, 5)
        CalculateTriangles()
        Assert.Equal(-1, TriangleCount)
    End Sub

    <Fact>
    Public Sub FindZValueGivesThePlaneInsideAndZeroOutside()
        AddVertex(0, 0, 0)
        AddVertex(100, 0, 0)
        AddVertex(0, 100, 100)
        CalculateTriangles()
        Assert.Equal(30.0F, FindZValue(20, 30))
        Assert.Equal(0.0F, FindZValue(90, 90))
        ' (0,0) lies left of the side from (0,10) to (0.4,0), so outside.
        EmptyVertexList()
        AddVertex(0.4F, 0, 10)
        AddVertex(10, 0, 10)
        AddVertex(0, 10, 10)
        CalculateTriangles()
        Assert.Equal(0.0F, FindZValue(0, 0))
    End Sub

    <Fact>
    Public Sub AddVertexStopsAtMaxVertices()
        For cnt As Integer = 0 To MaxVertices
            AddVertex(cnt, cnt)
        Next
        Assert.Equal(MaxVertices - 1, VertexCount)
        EmptyVertexList()
        AddVertex(7, 8)
        Assert.Equal(0, VertexCount)
        Assert.Equal(7.0F, Vertex(0).x)
        Assert.Equal(0.0F, Vertex(1).x)
    End Sub

    <Fact>
    Public Sub PointsSharingAHorizontalLineKeepTheDelaunayDiagonal()
        ' A, B share y; C lies just above AB and D far below, so AB is the Delaunay diagonal, not CD.
        AddVertex(0, 0)
        AddVertex(100, 0)
        AddVertex(50, 20)
        AddVertex(50, -200)
        CalculateTriangles()
        Assert.Equal(1, TriangleCount)
        Assert.Equal({"0-1", "0-2", "0-3", "1-2", "1-3"}, UndirectedEdges())
    End Sub

End Class
