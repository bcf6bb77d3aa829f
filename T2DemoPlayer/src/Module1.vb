' Launches the Tribes 2 game to play back a demo recording. Settings supply the game data
' directory, the demo subdirectory and a temporary demo file name, and a playback executable is
' chosen from what exists there. The demo path comes from the first command-line argument or,
' failing that, a console prompt. "random" is passed straight to the game, a path already under
' the demo directory is passed relative to it, and any other file is first copied into the demo
' directory under the temporary name. Errors are printed and the console waits for input before
' exiting.
Imports System.Configuration
Imports System.Diagnostics
Imports System.IO

Module Module1

    Sub Main(ByVal strArgs() As String)
        Dim appReader As New AppSettingsReader
        Dim strDemoName As String = CType(appReader.GetValue("T2TempDemoName", GetType(String)), String)
        Dim strGameDir As String = CType(appReader.GetValue("T2GameDataDirectory", GetType(String)), String)
        Dim strDemoDir As String

        Dim strExeName As String
        ' Tribes2DemoPlayback.exe wins when both executables exist. Paths are joined by plain
        ' concatenation, so T2GameDataDirectory must end with its own separator.
        If File.Exists(strGameDir & "Tribes2DemoPlayback.exe") Then
            strExeName = "Tribes2DemoPlayback.exe"
        ElseIf File.Exists(strGameDir & "Tribes2.exe") Then
            strExeName = "Tribes2.exe"
        Else
            Console.WriteLine("Improper instillation, neither Tribes2DemoPlayback.exe or Tribes2.exe could be found. This program must be installed to Tribes2\GameData, please reinstall to that path.")
            Console.WriteLine("Press any key to exit")
            Console.ReadLine()
            Return
        End If

        strDemoDir = strGameDir & CType(appReader.GetValue("T2DemoDirectory", GetType(String)), String)
        ' Needed so the file name appends cleanly and the prefix length below matches.
        If Not strDemoDir.EndsWith("\") Then
            strDemoDir += "\"
        End If

        Dim ProcessStarterStuff As New ProcessStartInfo()
        ProcessStarterStuff.FileName = strGameDir & strExeName
        ProcessStarterStuff.WorkingDirectory = strGameDir
        ' With shell execute off, the executable is started directly and runs with the game
        ' directory as its current directory.
        ProcessStarterStuff.UseShellExecute = False

        Dim strDemoArgument As String
        Try
            ' With no arguments, indexing strArgs throws, and the Catch falls back to prompting
            ' for a path.
            strDemoArgument = strArgs(0)
        Catch e As Exception
            Console.WriteLine("Supply a demo path:")
            Console.Write("> ")
            strDemoArgument = Console.ReadLine
            Console.WriteLine("You gave the following demo path:")
            Console.WriteLine(strDemoArgument)
        End Try


        If strDemoArgument = "random" Then
            'This next bit makes it so that Tribes 2 plays a random demo.
            'This requires tribes 2 to already have a demo list and that it will not simply use a cached previously played demo.

            Try
                ProcessStarterStuff.Arguments = " -nologin -playdemo random"
                Process.Start(ProcessStarterStuff)
            Catch exc As Exception
                Console.WriteLine("There was an error:" & exc.ToString)
                Console.WriteLine("Press any key to exit")
                Console.ReadLine()
            End Try
        Else
            Try
                'Assume we've been given a replay in the demos directory already
                If strDemoArgument.ToLower.IndexOf(strDemoDir.ToLower) = 0 Then
                    strDemoArgument = strDemoArgument.Remove(0, strDemoDir.Length)
                    ProcessStarterStuff.Arguments = " -nologin -playdemo """ & strDemoArgument & """"
                    Process.Start(ProcessStarterStuff)
                    Return
                End If
                If Not Directory.Exists(strDemoDir) Then Directory.CreateDirectory(strDemoDir)
                ' Overwrite is True so the same temporary name is replaced on every run.
                File.Copy(strDemoArgument, strDemoDir & strDemoName, True)
                ProcessStarterStuff.Arguments = " -nologin -playdemo " & strDemoName
                Process.Start(ProcessStarterStuff)
            Catch exc As Exception
                Console.WriteLine("There was an error:" & exc.ToString)
                Console.WriteLine("Press any key to exit")
                Console.ReadLine()
            End Try
        End If

    End Sub

End Module
