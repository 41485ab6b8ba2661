' Stand-in for the Windows shell, which opens a document or folder in its own program, for builds
' off Windows: Mono 6.8's Process.Start(path) throws Win32Exception there. It holds the one member
' of System.Diagnostics.Process that the program calls, hands the path to Debian's xdg-open and
' returns without waiting.
Namespace Shell
    Friend NotInheritable Class Process
        Public Shared Sub Start(fileName As String)
            Dim info As New System.Diagnostics.ProcessStartInfo("xdg-open", """" & fileName.Replace("\", "/") & """")
            info.UseShellExecute = False
            System.Diagnostics.Process.Start(info)
        End Sub
    End Class
End Namespace
