Module Delaunay
    Public Const MaxVertices As Integer = 10000
    Public Const MaxTriangles As Integer = 30000

    Public Structure dVertex
        Dim x As Single
        Dim y As Single
        Dim z As Single
    End Structure
    ''' <summary>
    ''' Indices run 0..MaxVertices+2. AddVertex stores at most MaxVertices points (last index 9999),
    ''' so the super vertices at VertexCount+1..+3 always fit.
    ''' </summary>
    Public Vertex(MaxVertices + 2) As dVertex ' leave room for super triangle
    Public VertexCount As Integer = -1

    Public Structure dTriangle
        Dim vv0 As Integer
        Dim vv1 As Integer
        Dim vv2 As Integer
    End Structure
    Public Triangle(MaxTriangles - 1) As dTriangle
    Public TriangleCount As Integer = -1
    ''' <summary>
    ''' Row 0 holds an edge's start vertex and row 1 its end. The second bound of -1 leaves no
    ''' columns until CalculateTriangles runs.
    ''' </summary>
    Public Edges(1, -1) As Integer

    ''' <summary>
    ''' Once MaxVertices points are stored, further calls do nothing and report nothing. z is read
    ''' only through FindZValue.
    ''' </summary>
    Public Sub AddVertex(ByVal x As Single, ByVal y As Single, _
                        Optional ByVal z As Single = 0.0F)
        ' Adds a vertex to the Vertex list for triangulation

        ' Protect the VertexCount from going greater than allowed.
        ' This should never happen during normal operation
        ' since invalid vertexes are not created.
        If VertexCount + 1 < MaxVertices Then
            VertexCount += 1

            ' Add the vertex to the vertex list
            Vertex(VertexCount).x = x
            Vertex(VertexCount).y = y
            Vertex(VertexCount).z = z
        End If
    End Sub

    ''' <summary>
    ''' ReDim without Preserve zeroes every entry, while TriangleCount and Edges keep their old
    ''' contents.
    ''' </summary>
    Public Sub EmptyVertexList()
        ' Removes all vertexes from the vertex list
        VertexCount = -1
        ReDim Vertex(MaxVertices + 2)
    End Sub


    ''' <summary>
    ''' Output is Triangle(0..TriangleCount) as vertex index triples and Edges holding each
    ''' undirected edge once. The super vertices are written past VertexCount without changing it.
    ''' </summary>
    Public Sub CalculateTriangles()
        ' Triangulation Sub
        ' Calculate a triangular mesh using the Bowyer-Watson algorithm.
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer
        Dim NumberEdges As Integer
        Dim NumberTriangles As Integer
        Dim Ok As Boolean
        Dim Ba As Boolean
        Dim Ca As Boolean
        Dim Aa As Boolean

        TriangleCount = -1
        ReDim Edges(1, MaxTriangles * 3)

        ' Add super triangle vertexes.
        ' Find extreme points in all dimensions.
        ' These values represent the range of the X and Y values from min to max.
        Dim XMin As Single = Vertex(0).x
        Dim xMax As Single = XMin
        Dim ymin As Single = Vertex(0).y
        Dim ymax As Single = ymin

        ' Loop through all points and update min and max values when extremes found
        For J = 1 To VertexCount
            If Vertex(J).x < XMin Then XMin = Vertex(J).x
            If Vertex(J).x > xMax Then xMax = Vertex(J).x
            If Vertex(J).y < ymin Then ymin = Vertex(J).y
            If Vertex(J).y > ymax Then ymax = Vertex(J).y
        Next

        ' Calc span of data, use for supertriangle size
        Dim DimX As Single = xMax - XMin
        Dim DimY As Single = ymax - ymin

        ' Longest Dimension is set based on the height or width
        ' (whichever is larger
        Dim DimMax As Single = DimY
        ' With a single point DimMax is 0 and all three super vertices coincide. InCircle then
        ' returns False and no triangles result.
        If DimX > DimY Then DimMax = DimX

        ' Determine center of dataset
        Dim x_mid As Single = (xMax + XMin) / 2.0F
        Dim y_mid As Single = (ymax + ymin) / 2.0F
        ' Example: points spanning x 150..250 and y 75..125 give centre (200,100) and DimMax 100,
        ' so the super vertices are (0,0), (200,300) and (400,0).

        ' This is a hack. When the super triangle is created
        ' at approximately the same size as the created triangles, it gets
        ' messed up when inserting points near the super triangle vertexes.
        ' So, the super triangle is made larger
        ' than the data set. This should ensure it does not interfere

        ' (I should really make this a no-fail routine)
        ' I think, this is almost guaranteed to work, but not 100%

        Vertex(VertexCount + 1).x = x_mid - (2.0F * DimMax)
        Vertex(VertexCount + 1).y = y_mid - DimMax

        Vertex(VertexCount + 2).x = x_mid
        Vertex(VertexCount + 2).y = y_mid + (2.0F * DimMax)

        Vertex(VertexCount + 3).x = x_mid + (2.0F * DimMax)
        Vertex(VertexCount + 3).y = y_mid - DimMax

        ' Initialize the Triangles
        Triangle(0).vv0 = VertexCount + 1
        Triangle(0).vv1 = VertexCount + 2
        Triangle(0).vv2 = VertexCount + 3

        ' Include each point one at a time into the existing mesh'
        NumberTriangles = 0 ' At this point, only the super triangle exists.
        For I = 0 To VertexCount
            NumberEdges = 0
            K = -1
            Do  ' While K < NumberTriangles Loop checks all forming Triangles
                K += 1

                '   Calculate Circumcircle of triangle with point K'
                Ok = InCircle(Vertex(I).x, Vertex(I).y, _
                              Vertex(Triangle(K).vv0).x, Vertex(Triangle(K).vv0).y, _
                              Vertex(Triangle(K).vv1).x, Vertex(Triangle(K).vv1).y, _
                              Vertex(Triangle(K).vv2).x, Vertex(Triangle(K).vv2).y)
                If Ok Then
                    ' If point I is in the circumcircle store the edges
                    If NumberEdges + 2 > UBound(Edges, 2) _
                            Or K > MaxTriangles Then Exit Sub

                    Edges(0, NumberEdges) = Triangle(K).vv0
                    Edges(1, NumberEdges) = Triangle(K).vv1
                    Edges(0, NumberEdges + 1) = Triangle(K).vv1
                    Edges(1, NumberEdges + 1) = Triangle(K).vv2
                    Edges(0, NumberEdges + 2) = Triangle(K).vv2
                    Edges(1, NumberEdges + 2) = Triangle(K).vv0
                    NumberEdges += 3
                    '//  Get rid of that triangle.
                    Triangle(K).vv0 = Triangle(NumberTriangles).vv0
                    Triangle(K).vv1 = Triangle(NumberTriangles).vv1
                    Triangle(K).vv2 = Triangle(NumberTriangles).vv2
                    K -= 1
                    NumberTriangles -= 1
                End If
            Loop Until K >= NumberTriangles

            ' Save all the edges uniquely
            If NumberEdges - 1 > UBound(Edges, 2) Then Exit Sub

            ' Every triangle keeps the super triangle's winding, so an edge shared by two removed
            ' triangles is stored once as a to b and once as b to a. Both copies are marked -1,
            ' leaving only the outline of the removed region.
            For J = 0 To NumberEdges - 2
                If Edges(0, J) <> -1 And Edges(1, J) <> -1 Then
                    For K = J + 1 To NumberEdges - 1
                        If Edges(0, K) <> -1 And Edges(1, K) <> -1 Then
                            If Edges(0, J) = Edges(1, K) Then
                                If Edges(1, J) = Edges(0, K) Then
                                    Edges(0, J) = -1
                                    Edges(1, J) = -1
                                    Edges(0, K) = -1
                                    Edges(1, K) = -1
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            ' Add a triangle for each edges left with the current point
            For J = 0 To NumberEdges - 1
                ' Each surviving edge keeps its direction, so the new triangle (a, b, I) keeps the
                ' same winding.
                If Edges(0, J) <> -1 And Edges(1, J) <> -1 Then
                    NumberTriangles += 1

                    If J > UBound(Edges, 2) _
                            Or NumberTriangles > UBound(Triangle) Then Exit Sub
                    Triangle(NumberTriangles).vv0 = Edges(0, J)
                    Triangle(NumberTriangles).vv1 = Edges(1, J)
                    Triangle(NumberTriangles).vv2 = I
                End If
            Next

        Next       '       // Next point

        ' Remove triangles with supertriangle vertices
        ' These are triangles which have a vertex number greater than VertexCount
        K = -1
        Do
            K += 1
            If Triangle(K).vv0 > VertexCount Or Triangle(K).vv1 > VertexCount _
                    Or Triangle(K).vv2 > VertexCount Then

                ' copy last tri to current tri and decrement the counts loop until
                ' the current triangle does not have a supertriangle vertex.
                Triangle(K).vv0 = Triangle(NumberTriangles).vv0
                Triangle(K).vv1 = Triangle(NumberTriangles).vv1
                Triangle(K).vv2 = Triangle(NumberTriangles).vv2
                K -= 1
                NumberTriangles -= 1

            End If
        Loop Until K >= NumberTriangles


        NumberEdges = -1
        ' Three columns per triangle covers the case with no shared edges. With no triangles, the
        ' trim below leaves Edges empty.
        If NumberTriangles > -1 Then ReDim Edges(1, (NumberTriangles + 1) * 3)

        For I = 0 To NumberTriangles
            ' Save the three edges of I in the order V1-V2,V2-V3,V3-V1 ensuring that the
            ' points are not duplicated
            Ba = True
            Ca = True
            Aa = True

            p1 = Triangle(I).vv0
            p2 = Triangle(I).vv1
            p3 = Triangle(I).vv2

            ' Each triangle scans every edge saved so far, so time grows with the square of the
            ' triangle count.
            For J = 0 To NumberEdges
                If (Edges(0, J) = p1 And Edges(1, J) = p2) Then Ba = False
                If (Edges(0, J) = p2 And Edges(1, J) = p1) Then Ba = False
                If (Edges(0, J) = p2 And Edges(1, J) = p3) Then Ca = False
                If (Edges(0, J) = p3 And Edges(1, J) = p2) Then Ca = False
                If (Edges(0, J) = p3 And Edges(1, J) = p1) Then Aa = False
                If (Edges(0, J) = p1 And Edges(1, J) = p3) Then Aa = False
            Next

            If Ba Then
                NumberEdges += 1
                Edges(0, NumberEdges) = p1
                Edges(1, NumberEdges) = p2
            End If
            If Ca Then
                NumberEdges += 1
                Edges(0, NumberEdges) = p2
                Edges(1, NumberEdges) = p3
            End If
            If Aa Then
                NumberEdges += 1
                Edges(0, NumberEdges) = p3
                Edges(1, NumberEdges) = p1
            End If

        Next

        ReDim Preserve Edges(1, NumberEdges)   ' Save the triangles and erase excess memory
        ' TriangleCount is assigned only here, so every early Exit Sub above leaves it at -1 and
        ' callers see no triangles.
        TriangleCount = NumberTriangles

    End Sub

    ''' <summary>
    ''' The centre is where two perpendicular side bisectors meet. A horizontal side has a vertical
    ''' bisector, so the branches use the other side's. Example: (0,0), (4,0), (0,4) take the
    ''' y2 = y1 branch with M2 = 1, giving centre (2,2) and R = 8. Three points on one horizontal
    ''' line return False.
    ''' </summary>
    Private Function InCircle(ByVal xp As Single, ByVal yp As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single) As Boolean
        ' Return T if the point (xp,yp) lies inside the circumcircle
        ' made up by points (x1,y1) (x2,y2) (x3,y3)
        Dim M1 As Single
        Dim M2 As Single
        Dim MX1 As Single
        Dim MX2 As Single
        Dim MY1 As Single
        Dim MY2 As Single
        Dim XC As Single
        Dim YC As Single
        Dim Ins As Boolean
        Dim Comp As Single
        Dim R As Single
        Dim Distance As Single

        Ins = False

        If y1 = y2 And y2 = y3 Then
            Exit Function
        ElseIf y2 = y1 Then
            M2 = -(x3 - x2) / (y3 - y2)
            MX2 = (x2 + x3) / 2
            MY2 = (y2 + y3) / 2
            XC = (x2 + x1) / 2
            YC = M2 * (XC - MX2) + MY2
        ElseIf y3 = y2 Then
            M1 = -(x2 - x1) / (y2 - y1)
            MX1 = (x1 + x2) / 2
            MY1 = (y1 + y2) / 2
            XC = (x3 + x2) / 2
            YC = M1 * (XC - MX1) + MY1
        Else
            M1 = -(x2 - x1) / (y2 - y1)
            M2 = -(x3 - x2) / (y3 - y2)
            MX1 = (x1 + x2) / 2
            MX2 = (x2 + x3) / 2
            MY1 = (y1 + y2) / 2
            MY2 = (y2 + y3) / 2
            XC = (M1 * MX1 - M2 * MX2 + MY2 - MY1) / (M1 - M2)
            YC = M1 * (XC - MX1) + MY1
        End If

        Distance = x2 - XC
        Comp = y2 - YC
        ' R and Distance are squared lengths, so no square root is needed, and a point on the
        ' circle counts as inside.
        R = Distance * Distance + Comp * Comp
        Distance = xp - XC
        Comp = yp - YC
        Distance = Distance * Distance + Comp * Comp
        If Distance <= R Then Ins = True
        Return Ins

    End Function

    ''' <summary>
    ''' Result is the z component of (x2-x1, y2-y1) x (xp-x1, yp-y1), and a positive value maps to
    ''' -1. Example: line (0,0) to (10,0) with point (5,5) gives 50, so -1.
    ''' </summary>
    Private Function WhichSide(ByVal xp As Single, ByVal yp As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As Short
        ' Determines whether point lies left, right or on line formed by x1, x2

        Dim Result As Double = (yp - y1) * (x2 - x1) - (y2 - y1) * (xp - x1)

        If Result > 0.0 Then
            ' If result is positive, point lies on one side
            Return -1
        ElseIf Result = 0.0 Then
            ' If result is 0, point lies on line
            Return 0
        Else
            ' If result is negative, point lies on the other side
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Stops at the first containing triangle whose plane gives z &gt; 0. Otherwise it returns the
    ''' last containing triangle's value, or 0 if no triangle contains (x, y). A point on a shared
    ''' edge lies in several triangles.
    ''' </summary>
    Public Function FindZValue(ByVal x As Integer, ByVal y As Integer) As Single
        ' Return the Z value for the supplied X,Y location if
        ' it is within an established triangle.

        Dim J As Integer
        Dim ZValue As Single = 0.0F

        For J = 0 To TriangleCount
            If InTriangle(x, y, Triangle(J).vv0, Triangle(J).vv1, Triangle(J).vv2) Then
                ZValue = PlanePoint(x, y, Vertex(Triangle(J).vv0), _
                                    Vertex(Triangle(J).vv1), Vertex(Triangle(J).vv2))
                If ZValue > 0.0F Then
                    Exit For
                End If
            End If

        Next

        Return ZValue

    End Function

    Private Function InTriangle(ByVal x As Integer, ByVal y As Integer, ByVal v0 As Integer, _
                               ByVal v1 As Integer, ByVal v2 As Integer) As Boolean
        ' Test if point (x,y) lies within the triangle connecting points
        ' (x1,y1), (x2,y2) (x3,y3). Return this information as True (inside the triangle) or
        ' False (outside the triangle)

        Dim InTri As Boolean = False
        Dim w1 As Single
        Dim w2 As Single
        Dim w3 As Single
        Dim x1 As Single = Vertex(v0).x
        Dim y1 As Single = Vertex(v0).y
        Dim x2 As Single = Vertex(v1).x
        Dim y2 As Single = Vertex(v1).y
        Dim x3 As Single = Vertex(v2).x
        Dim y3 As Single = Vertex(v2).y

        ' The following uses the sign of the z component of the cross
        ' product to determine whether the points are arranged
        ' clockwise or counterclockwise.  The function returns
        ' 1 if the points are counterclockwise,
        ' -1 if they are clockwise. Zero if along the same line
        w1 = WhichSide(x, y, x1, y1, x2, y2)
        w2 = WhichSide(x, y, x2, y2, x3, y3)
        w3 = WhichSide(x, y, x3, y3, x1, y1)

        ' These tests work for either winding. Two zeros put the point at the vertex shared by
        ' those edge lines, one zero with the other two equal puts it on an edge, and all three
        ' equal means strictly inside.
        If w1 = 0.0F And w2 = 0.0F Then InTri = True
        If w1 = 0.0F And w3 = 0.0F Then InTri = True
        If w2 = 0.0F And w3 = 0.0F Then InTri = True
        If w1 = 0.0F And w2 = w3 Then InTri = True
        If w2 = 0.0F And w1 = w3 Then InTri = True
        If w3 = 0.0F And w1 = w2 Then InTri = True
        If w1 = w2 And w2 = w3 Then InTri = True
        Return InTri
    End Function

    Private Function PlanePoint(ByVal x As Double, ByVal y As Double, ByVal p1 As dVertex, _
                                ByVal p2 As dVertex, ByVal p3 As dVertex) As Double
        ' Returns z value for location x, y

        Dim UnitA As Double
        Dim UnitB As Double
        Dim UnitC As Double
        Dim UnitD As Double

        UnitA = p1.y * (p2.z - p3.z) + p2.y * (p3.z - p1.z) + p3.y * (p1.z - p2.z)
        UnitB = p1.z * (p2.x - p3.x) + p2.z * (p3.x - p1.x) + p3.z * (p1.x - p2.x)
        UnitC = p1.x * (p2.y - p3.y) + p2.x * (p3.y - p1.y) + p3.x * (p1.y - p2.y)
        UnitD = -p1.x * (p2.y * p3.z - p3.y * p2.z) - _
                p2.x * (p3.y * p1.z - p1.y * p3.z) - _
                p3.x * (p1.y * p2.z - p2.y * p1.z)
        ' UnitC is twice the signed area of the xy projection. Near zero the plane is nearly
        ' vertical, so 0 is returned. Example: (0,0,0), (1,0,0), (0,1,1) give A=0, B=-1, C=1, D=0,
        ' so z = y.
        If Math.Abs(UnitC) > 0.0001 Then
            Return -(UnitA * x + UnitB * y + UnitD) / UnitC
        Else
            Return 0.0
        End If
    End Function

End Module
