' Stand-in for one member of the .NET run-time library, compiled into the program only when it is
' not built on Windows: under Mono, Process.Start with a folder fails ("Cannot find the specified
' file") instead of handing it to the desktop shell. This Process takes the program's calls to
' Process.Start and hands the path, with '\' read as '/', to xdg-open, the desktop's opener.
Friend Class Process

    Public Shared Function Start(ByVal fileName As String) As Diagnostics.Process
        Return Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("xdg-open", """" & fileName.Replace("\", "/") & """") With {.UseShellExecute = False})
    End Function

End Class
