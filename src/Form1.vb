''' <summary>
''' All points and triangles live in the shared Delaunay module, not in this form.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The duplicate test compares exact integer pixel positions, so a click on an existing point
    ''' only triggers a redraw.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs) _
                                      Handles PictureBox1.MouseDown
        ' Called when user clicks within the picture box

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' User is resetting the triangles, so reset data
            ' in delaunay module
            ClearPoints()
        Else
            ' Add a vertex to my triangle mesh and draw the resulting triangles
            Dim exists As Boolean = False

            ' Check whether a point already exists at this location.
            For cnt As Integer = 0 To VertexCount
                ' If Mouse point (e) matches current point in list at [cnt], exists = True
                If Vertex(cnt).x = e.X And Vertex(cnt).y = e.Y Then exists = True
            Next

            ' Only add vertices that do not already exist
            If exists = False Then
                ' Add vertex at mouse location to triangulation mesh
                AddVertex(e.X, e.Y)
            End If

            ' Show new triangles
            DrawTriangles()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole triangulation from every stored point on each call and draws onto a fresh
    ''' bitmap. The counts are last indices, -1 when empty, hence the +1. Three non-collinear points
    ''' give VertexCount 2 and TriangleCount 0, shown as "3 points, 1 triangles".
    ''' </summary>
    Private Sub DrawTriangles()
        ' Draw the vertexes and edges calculated within delaunay.vb as part of the triangulation algorithm

        ' Create Bitmap to draw and draw on it
        Dim objBitmap As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        ' Drawing goes to the off-screen bitmap, and nothing appears until it is assigned to
        ' PictureBox1.Image at the end.
        Dim objGraphics As Graphics = Graphics.FromImage(objBitmap)
        ' Define a pen to draw with
        Dim objPen As New Pen(Color.Blue)

        ' Load the vertexes and run Bowyer-Watson triangulation function
        ' (Updates delaunay code with data for vertexes and edges)
        CalculateTriangles()

        ' Update Status bar
        lblStatusBar.Text = VertexCount + 1 & " points, " & _
                            TriangleCount + 1 & " triangles"

        ' Clear PictureBox
        PictureBox1.Refresh()

        ' Draw vertexes
        If TriangleCount > -1 Then
            ' Draw triangles using vertexes and edges from delaunay code

            ' Loop through each triangle
            For cnt As Integer = 0 To TriangleCount
                ' Draw three lines, one for each side of the triangle
                objGraphics.DrawLine(objPen, CInt(Vertex(Triangle(cnt).vv0).x), _
                                        CInt(Vertex(Triangle(cnt).vv0).y), _
                                        CInt(Vertex(Triangle(cnt).vv1).x), _
                                        CInt(Vertex(Triangle(cnt).vv1).y))

                objGraphics.DrawLine(objPen, CInt(Vertex(Triangle(cnt).vv1).x), _
                                        CInt(Vertex(Triangle(cnt).vv1).y), _
                                        CInt(Vertex(Triangle(cnt).vv2).x), _
                                        CInt(Vertex(Triangle(cnt).vv2).y))

                objGraphics.DrawLine(objPen, CInt(Vertex(Triangle(cnt).vv0).x), _
                                        CInt(Vertex(Triangle(cnt).vv0).y), _
                                        CInt(Vertex(Triangle(cnt).vv2).x), _
                                        CInt(Vertex(Triangle(cnt).vv2).y))
            Next
        Else
            ' Triangles aren't calculated, so just show vertexes

            ' Loop through all vertexes
            For cnt As Integer = 0 To VertexCount
                ' Draw a circle for each Vertex
                objGraphics.DrawEllipse(objPen, CInt(Vertex(cnt).x) - 2, _
                                        CInt(Vertex(cnt).y) - 2, 4, 4)
            Next
        End If

        objPen.Dispose()
        objGraphics.Dispose()

        ' Copy drawing to PictureBox
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = objBitmap
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

    ''' <summary>
    ''' TriangleCount is not reset here and keeps its last value until CalculateTriangles runs
    ''' again. The old drawing is replaced by a blank bitmap of the current size, not erased.
    ''' </summary>
    Private Sub ClearPoints()
        ' Clear all vertexes from triangulation mesh
        EmptyVertexList()

        ' Create Bitmap to draw and clear it
        Dim objBitmap As New Bitmap(PictureBox1.Width, PictureBox1.Height)

        ' Clear PictureBox
        PictureBox1.Refresh()
        ' Show cleared drawing
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = objBitmap
        If oldImage IsNot Nothing Then oldImage.Dispose()

        ' Update Status bar
        lblStatusBar.Text = "Screen cleared"
    End Sub

End Class
