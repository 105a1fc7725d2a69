Imports System.IO

''' <summary>
''' A user's machine for one test: its own folder (the home, with Mono's registry) and temp folder. Run starts a part's
''' host stand-in with its plug-in, types lines into it and returns what it printed.
''' </summary>
Public Class HostSession
    Public Shared ReadOnly Root As String = FindRoot()
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "wd2cad-tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Folder, "tmp"))
    End Sub

    Private Shared Function FindRoot() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "wd2cad.sln"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function

    ''' <summary>A path in this session's folder.</summary>
    Public Function PathOf(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    ''' <summary>The plug-in of a part (e.g. "002").</summary>
    Public Shared Function Plugin(part As String) As String
        Return Path.Combine(Root, part & "_wd2cad", "src", "bin", "WD2CAD.dll")
    End Function

    ''' <summary>Runs host (acad, icad, bcad) with a plug-in and a drawing (Nothing: a new one), types the lines, returns standard output and error.</summary>
    Public Function Run(host As String, pluginPath As String, drawing As String, ParamArray lines As String()) As String
        Dim psi As New ProcessStartInfo("mono") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True,
            .WorkingDirectory = Folder}
        psi.EnvironmentVariables("HOME") = Folder
        psi.EnvironmentVariables("TMPDIR") = Path.Combine(Folder, "tmp")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' A page the plug-in opens goes to the browser BROWSER names; none here unless a test sets one.
        If Environment.GetEnvironmentVariable("BROWSER") Is Nothing Then psi.EnvironmentVariables("BROWSER") = "true"
        psi.Arguments = String.Join(" ", {Path.Combine(Root, "stubs", "cad", host, "bin", host & ".exe"), pluginPath, drawing}.
                                    Where(Function(a) a IsNot Nothing).Select(Function(a) """" & a & """"))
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
