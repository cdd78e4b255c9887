Imports System.Diagnostics

''' <summary>Runs the programs the way a user starts them, under mono, with a HOME of its own.</summary>
Public Module TestUtil

    ''' <summary>The build's shared output folder (programs, add-in, data files, stand-ins).</summary>
    Public ReadOnly Property OutDir As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Public Function NewTempDir() As String
        Dim strDir = Path.Combine(Path.GetTempPath(), "pscwtest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    ''' <summary>Polls fn until it holds; False when it still doesn't after intSeconds.</summary>
    Public Function WaitUntil(fn As Func(Of Boolean), Optional intSeconds As Integer = 30) As Boolean
        Dim dtEnd = Now.AddSeconds(intSeconds)
        Do Until fn()
            If Now > dtEnd Then Return False
            Threading.Thread.Sleep(300)
        Loop
        Return True
    End Function

    ''' <summary>Runs exe under mono with HOME set to home; returns the exit code and the output.</summary>
    Public Function RunMono(exe As String, home As String, ByRef output As String, ParamArray args() As String) As Integer
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.WorkingDirectory = Path.GetDirectoryName(exe)
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Dim errTask = p.StandardError.ReadToEndAsync()
            output = p.StandardOutput.ReadToEnd()
            If Not p.WaitForExit(300000) Then p.Kill()
            output &= errTask.Result
            Return p.ExitCode
        End Using
    End Function

End Module
