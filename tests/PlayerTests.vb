''' <summary>
''' Each test builds a game folder with Run.Game, runs the player under mono, and checks what the
''' stub game prints: its start path, working folder, arguments and demo content. The tests cover
''' copying under the temp name, playing in place, random, the prompt, the choice of executable, and
''' failures that start no game.
''' </summary>
Public Class PlayerTests

    <Fact>
    Public Sub CopiesDemoUnderTempNameAndOverwritesLastCopy()
        Dim game = Run.Game("Tribes2.exe")
        Dim other = TempFolder()
        File.WriteAllText(other & "one.rec", "first demo")
        File.WriteAllText(other & "two.rec", "second demo")
        ' The demo sits outside the game folder, so the player copies it into base/recordings as
        ' temp_demoplayer.rec.
        Dim output = Mono(game & "T2DemoPlayer.exe", "", other & "one.rec").Output
        Assert.Contains("Started as: " & game & "Tribes2.exe" & vbLf & "Working directory: " & game.TrimEnd("/"c), output)
        Assert.Contains("Arguments: -nologin -playdemo temp_demoplayer.rec" & vbLf & "first demo", output)
        Assert.Contains("second demo", Mono(game & "T2DemoPlayer.exe", "", other & "two.rec").Output)
        ' A single file after two runs shows that the second copy overwrote the first.
        Assert.Equal("second demo", File.ReadAllText(Assert.Single(Directory.GetFiles(game & "base/recordings"))))
    End Sub

    <Fact>
    Public Sub PlaysDemoInDemoFolderInPlace()
        Dim game = Run.Game("Tribes2.exe")
        Directory.CreateDirectory(game & "base/recordings")
        File.WriteAllText(game & "base/recordings/mine.rec", "recorded here")
        ' With backslashes, the path starts with the player's demo folder, which is the game
        ' folder plus base\recordings\, so it is played in place and nothing is copied.
        Dim output = Mono(game & "T2DemoPlayer.exe", "", game & "base\recordings\mine.rec").Output
        Assert.Contains("-playdemo mine.rec" & vbLf & "recorded here", output)
        Assert.Single(Directory.GetFiles(game & "base/recordings"))
        File.WriteAllText(game & "base/recordings/my demo.rec", "spaced name")
        ' The space-containing name reaches the game as one argument because the player quotes it.
        Assert.Contains("-playdemo my demo.rec" & vbLf & "spaced name", Mono(game & "T2DemoPlayer.exe", "", game & "base\recordings\my demo.rec").Output)
    End Sub

    <Fact>
    Public Sub AsksGameForRandomDemo()
        Dim game = Run.Game("Tribes2.exe")
        Assert.Contains("Arguments: -nologin -playdemo random" & vbLf, Mono(game & "T2DemoPlayer.exe", "", "random").Output)
    End Sub

    <Fact>
    Public Sub PromptsForDemoPathWithoutArgument()
        Dim game = Run.Game("Tribes2.exe")
        Dim other = TempFolder()
        File.WriteAllText(other & "one.rec", "typed demo")
        ' With no argument, the piped path answers the prompt.
        Dim output = Mono(game & "T2DemoPlayer.exe", other & "one.rec" & vbLf).Output
        Assert.Contains("Supply a demo path:", output)
        Assert.Contains("-playdemo temp_demoplayer.rec" & vbLf & "typed demo", output)
    End Sub

    <Fact>
    Public Sub PrefersDemoPlaybackExecutable()
        ' Both executables exist, and the playback one is chosen first.
        Dim game = Run.Game("Tribes2.exe", "Tribes2DemoPlayback.exe")
        Assert.Contains("Started as: " & game & "Tribes2DemoPlayback.exe", Mono(game & "T2DemoPlayer.exe", "", "random").Output)
    End Sub

    <Fact>
    Public Sub StartsNoGameOnMissingExecutableOrDemo()
        ' The game folder has no executable, and the piped newline answers the exit prompt.
        Dim output = Mono(Run.Game() & "T2DemoPlayer.exe", vbLf, "random").Output
        Assert.Contains("Improper instillation", output)
        Assert.DoesNotContain("Started as", output)
        Dim game = Run.Game("Tribes2.exe")
        output = Mono(game & "T2DemoPlayer.exe", vbLf, TempFolder() & "missing.rec").Output
        Assert.Contains("There was an error", output)
        Assert.DoesNotContain("Started as", output)
    End Sub

End Class
