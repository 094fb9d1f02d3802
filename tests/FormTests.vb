<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    <Fact>
    Public Sub StartOpensForm1()
        Dim app As Global.TestDelaunay.My.MyApplication = Global.TestDelaunay.My.MyProject.Application
        Dim framework As Type = GetType(ApplicationServices.WindowsFormsApplicationBase)
        Dim hidden As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        framework.GetMethod("OnCreateMainForm", hidden).Invoke(app, Nothing)
        Dim main As Form1 = Assert.IsType(Of Form1)(framework.GetProperty("MainForm", hidden).GetValue(app))
        Assert.Equal("Test Delaunay", main.Text)
        Assert.Equal("Click to create a point", main.lblStatusBar.Text)
    End Sub

End Class
