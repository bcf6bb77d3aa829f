''' <summary>
''' Runs the config program under mono and reads back the settings file it writes. One test passes a
''' folder holding a space and an ampersand, split at the space into two arguments, and the XML
''' still loads. The other expects exit code 1 when the folder is missing.
''' </summary>
Public Class ConfigTests

    <Fact>
    Public Sub WritesConfigForFolderSplitAtItsSpace()
        Dim folder = TempFolder() & "R&D/"
        Directory.CreateDirectory(folder)
        Dim result = Mono(ConfigExe, "", folder.Split(" "c))
        Assert.Equal(0, result.Code)
        Dim settings = XDocument.Load(folder & "T2DemoPlayer.exe.config").Descendants("add").ToDictionary(Function(e) e.@key, Function(e) e.@value)
        Assert.Equal(folder, settings("T2GameDataDirectory"))
        Assert.Equal("base\recordings", settings("T2DemoDirectory"))
        Assert.Equal("temp_demoplayer.rec", settings("T2TempDemoName"))
    End Sub

    <Fact>
    Public Sub ExitsWithOneWhenFolderIsMissing()
        Dim folder = TempFolder() & "missing/"
        Dim result = Mono(ConfigExe, vbLf, folder)
        Assert.Equal(1, result.Code)
        Assert.Contains("DirectoryNotFoundException", result.Output)
        Assert.False(Directory.Exists(folder))
    End Sub

End Class
