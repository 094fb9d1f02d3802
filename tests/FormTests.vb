<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    ''' <summary>
    ''' Reaches the protected members OnMouseDown, OnCreateMainForm and MainForm, which ordinary
    ''' calls can't.
    ''' </summary>
    Private Const Hidden As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
    Private ReadOnly form As Form1

    Public Sub New()
        ' The vertex list is used without going through the form, so it is emptied before each new
        ' Form1 to keep tests apart.
        EmptyVertexList()
        form = New Form1()
    End Sub

    ' Raises the PictureBox's MouseDown as a click would, so Form1's Handles clause is used.
    Private Sub Click(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' Invoking the protected OnMouseDown raises MouseDown at (x, y) with one click and no
        ' wheel delta.
        GetType(Control).GetMethod("OnMouseDown", Hidden).Invoke(form.PictureBox1, New Object() {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub StartOpensForm1()
        Dim app As Global.TestDelaunay.My.MyApplication = Global.TestDelaunay.My.MyProject.Application
        Dim framework As Type = GetType(ApplicationServices.WindowsFormsApplicationBase)
        ' Creates the main form the way application startup would, without running a message loop.
        framework.GetMethod("OnCreateMainForm", Hidden).Invoke(app, Nothing)
        Dim main As Form1 = Assert.IsType(Of Form1)(framework.GetProperty("MainForm", Hidden).GetValue(app))
        Assert.Equal("Test Delaunay", main.Text)
        Assert.Equal("Click to create a point", main.lblStatusBar.Text)
    End Sub

    <Fact>
    Public Sub LeftClicksAddPointsAndDrawTriangles()
        Click(MouseButtons.Left, 10, 10)
        ' The status shows counts one above VertexCount and TriangleCount, which hold last
        ' indices.
        Assert.Equal("1 points, 0 triangles", form.lblStatusBar.Text)
        Click(MouseButtons.Left, 110, 10)
        Assert.Equal("2 points, 0 triangles", form.lblStatusBar.Text)
        Click(MouseButtons.Left, 10, 110)
        Assert.Equal("3 points, 1 triangles", form.lblStatusBar.Text)
        Dim picture As Bitmap = CType(form.PictureBox1.Image, Bitmap)
        ' The checked pixels are side midpoints: (60,10) of (10,10)-(110,10), (10,60) of
        ' (10,10)-(10,110), and (60,60) of (110,10)-(10,110).
        Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(60, 10).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(10, 60).ToArgb())
        Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(60, 60).ToArgb())
    End Sub

    <Fact>
    Public Sub ClickOnExistingPointAddsNone()
        Click(MouseButtons.Left, 10, 10)
        Click(MouseButtons.Left, 110, 10)
        Click(MouseButtons.Left, 10, 10)
        Assert.Equal("2 points, 0 triangles", form.lblStatusBar.Text)
        ' VertexCount 1 means indices 0 and 1 are filled, so the repeated click at (10,10) added
        ' nothing.
        Assert.Equal(1, VertexCount)
    End Sub

    <Fact>
    Public Sub RightClickClears()
        Click(MouseButtons.Left, 10, 10)
        Click(MouseButtons.Right, 10, 10)
        Assert.Equal("Screen cleared", form.lblStatusBar.Text)
        Assert.Equal(-1, VertexCount)
    End Sub

End Class
