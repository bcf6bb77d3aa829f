' Joins the command-line arguments into a directory path and writes an XML app config into it,
' storing that path as the game data directory next to fixed demo settings; it returns 0, or 1
' after printing the error.
Imports System.IO

Module Module1

    <STAThread()> _
    Function Main(ByVal args() As String) As Integer
        Dim exitCode As Integer
        Try
            Dim sw As StreamWriter
            Dim sb As New Text.StringBuilder
            ' Rejoining with single spaces rebuilds a path the shell split at spaces.
            For Each arg As String In args
                sb.Append(arg)
                sb.Append(" ")
            Next
            ' The file name is appended to the joined text with no separator added.
            sw = New StreamWriter(sb.ToString.Trim & "T2DemoPlayer.exe.config", False)
            sw.WriteLine("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            sw.WriteLine("<configuration>")
            sw.WriteLine("  <appSettings>")
            ' Escaping keeps quotes, ampersands or angle brackets in the path from breaking the
            ' XML attribute.
            sw.WriteLine("    <add key=""T2GameDataDirectory"" value=""" & Security.SecurityElement.Escape(sb.ToString.Trim) & """ />")
            sw.WriteLine("    <add key=""T2DemoDirectory"" value=""base\recordings"" />")
            sw.WriteLine("    <add key=""T2TempDemoName"" value=""temp_demoplayer.rec"" />")
            sw.WriteLine("  </appSettings>")
            sw.WriteLine("</configuration>")
            sw.Close()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Waits for Enter so the error stays readable before the console closes.
            Console.ReadLine()
            exitCode = 1
        End Try
        Return exitCode
    End Function

End Module
