' Stand-in for the Windows Script Host's WScript.Shell COM object, which Module1.ShellAndWaitNoRef
' creates with CreateObject. Run hands the command line to /bin/sh.
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Namespace WScript

    <ProgId("WScript.Shell")>
    Public Class Shell

        Public Function Run(ByVal command As String, Optional ByVal windowStyle As Integer = 1, Optional ByVal waitOnReturn As Boolean = False) As Integer
            ' Mono splits Arguments as a POSIX shell would: the command goes whole in single quotes.
            Dim infos As New ProcessStartInfo("/bin/sh", "-c '" & command.Replace("'", "'\''") & "'")
            infos.UseShellExecute = False
            Using processus As Process = Process.Start(infos)
                If Not waitOnReturn Then Return 0
                processus.WaitForExit()
                Return processus.ExitCode
            End Using
        End Function
    End Class

End Namespace
