' Runs the built programs with mono, as a user does, in temp folders that each test makes.
Public Module Run

    Private ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))

    Public ReadOnly ConfigExe As String = Built("T2DemoPlayerConfig/src", "T2DemoPlayerConfig.exe")

    Public Function Built(project As String, name As String) As String
        Return Path.Combine(Root, project, "bin/Debug/net48", name)
    End Function

    Public Function Mono(exe As String, input As String, ParamArray args() As String) As (Code As Integer, Output As String)
        Dim info As New ProcessStartInfo("mono") With {.RedirectStandardInput = True, .RedirectStandardOutput = True}
        info.Environment("MONO_IOMAP") = "all"
        info.ArgumentList.Add(exe)
        For Each arg In args
            info.ArgumentList.Add(arg)
        Next
        Using p = Process.Start(info)
            p.StandardInput.Write(input)
            p.StandardInput.Close()
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return (p.ExitCode, output)
        End Using
    End Function

    Public Function TempFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "t2 " & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' A game folder as the installer leaves it: the game under the given names, the player, and
    ' the config that the config program writes for that folder.
    Public Function Game(ParamArray exeNames() As String) As String
        Dim folder = TempFolder()
        For Each name In exeNames
            File.Copy(Built("stubs/Tribes2", "Tribes2.exe"), folder & name)
        Next
        File.Copy(Built("T2DemoPlayer/src", "T2DemoPlayer.exe"), folder & "T2DemoPlayer.exe")
        Mono(ConfigExe, "", folder)
        Return folder
    End Function

End Module
