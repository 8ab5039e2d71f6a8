Imports System.IO

Public Class ModuleTests

    <Fact>
    Public Sub WallPaperIsClearedThenRestoredOnce()
        Dim file As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "wallpaper.txt")
        Registry.CurrentUser.CreateSubKey("Control Panel\Desktop").SetValue("Wallpaper", "/usr/share/wall.png")

        DisplayWallPaper(False)
        Assert.Equal("", System.IO.File.ReadAllText(file))
        DisplayWallPaper(True)
        Assert.Equal("/usr/share/wall.png", System.IO.File.ReadAllText(file))
        System.IO.File.WriteAllText(file, "other")
        DisplayWallPaper(True)
        Assert.Equal("other", System.IO.File.ReadAllText(file))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub RegionCoversThePixelsOffTheKeyColour(ByVal isWhite As Boolean)
        Dim key As Color = If(isWhite, Color.White, Color.Magenta)
        Dim image As New Bitmap(5, 2)
        For x As Integer = 0 To 4
            image.SetPixel(x, 0, If(x = 0 Or x = 3, key, Color.Black))
            image.SetPixel(x, 1, If(x < 4, Color.Black, key))
        Next

        Dim region As Region = GetRegion(image, isWhite)

        For y As Integer = 0 To 1
            For x As Integer = 0 To 4
                Assert.Equal(image.GetPixel(x, y).ToArgb() <> key.ToArgb(), region.IsVisible(x, y))
            Next
        Next
    End Sub

    <Fact>
    Public Sub RegistryHelpers()
        FirstRun()
        Assert.Equal("seed", ReadRegKey(AgentKey, "Missing", "seed"))
        Assert.Equal("seed", Agent("Missing"))
        Assert.True(WriteRegKey(AgentKey, "Missing", "set"))
        Assert.Equal("set", ReadRegKey(AgentKey, "Missing", "seed"))
        Assert.True(DeleteRegKey(AgentKey, "Missing"))
        Assert.False(DeleteRegKey(AgentKey, "Missing"))
    End Sub
End Class
