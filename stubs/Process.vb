' Stand-in for the shell's "open" under Mono (compiled only when not built on Windows): Mono 6.8's
' Process.Start on a document throws "Access denied" before it reaches xdg-open. This class
' shadows Start(fileName) for the files' unqualified Process and hands the file to xdg-open.
Public Class Process
    Inherits System.Diagnostics.Process

    ''' <summary>The files' ".\rapport.pdf" is given to xdg-open as "./rapport.pdf".</summary>
    Public Shared Shadows Function Start(fileName As String) As System.Diagnostics.Process
        Dim info As New ProcessStartInfo("xdg-open", """" & fileName.Replace("\"c, "/"c) & """")
        info.UseShellExecute = False
        Return System.Diagnostics.Process.Start(info)
    End Function
End Class
