' A plain stand-in for the game, a host program that is not rebuilt here. It prints how it was
' started and, for -playdemo NAME, the content of the demo it was asked to play.
Module Game

    Sub Main(ByVal args() As String)
        Console.WriteLine("Started as: " & Reflection.Assembly.GetEntryAssembly().Location)
        Console.WriteLine("Working directory: " & Environment.CurrentDirectory)
        Console.WriteLine("Arguments: " & String.Join(" ", args))
        Dim i As Integer = Array.IndexOf(args, "-playdemo")
        If i >= 0 AndAlso i + 1 < args.Length AndAlso args(i + 1) <> "random" Then
            Console.WriteLine(IO.File.ReadAllText(IO.Path.Combine(Environment.CurrentDirectory, "base", "recordings", args(i + 1))))
        End If
    End Sub

End Module
