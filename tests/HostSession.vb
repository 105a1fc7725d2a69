Imports System.IO

''' <summary>Starts a part's host stand-in with its plug-in, types lines into it and keeps what it printed.</summary>
Public Class HostSession
    Public Shared ReadOnly Root As String = FindRoot()

    Private Shared Function FindRoot() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "wd2cad.sln"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function

    ''' <summary>A new empty folder for one test's files.</summary>
    Public Shared Function WorkFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "wd2cad-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Runs host (acad, icad, bcad) with part (e.g. 001) and a drawing, types the lines, returns standard output.</summary>
    Public Shared Function Run(host As String, part As String, drawing As String, ParamArray lines As String()) As String
        Dim psi As New ProcessStartInfo("mono") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True,
            .WorkingDirectory = If(drawing Is Nothing, Path.GetTempPath(), Path.GetDirectoryName(drawing))}
        psi.ArgumentList_Add(Path.Combine(Root, "stubs", "cad", host, "bin", host & ".exe"))
        psi.ArgumentList_Add(Path.Combine(Root, part & "_wd2cad", "src", "bin", "wd2cad.dll"))
        If drawing IsNot Nothing Then psi.ArgumentList_Add(drawing)
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out = p.StandardOutput.ReadToEndAsync()
            For Each line In lines
                p.StandardInput.WriteLine(line)
            Next
            p.StandardInput.Close()
            If Not p.WaitForExit(120000) Then p.Kill()
            Return out.Result & err.Result
        End Using
    End Function
End Class

Module StartInfoArguments
    ''' <summary>Appends one quoted argument (net48's ProcessStartInfo has no ArgumentList).</summary>
    <Runtime.CompilerServices.Extension>
    Sub ArgumentList_Add(psi As ProcessStartInfo, arg As String)
        psi.Arguments &= If(psi.Arguments = "", "", " ") & """" & arg & """"
    End Sub
End Module
