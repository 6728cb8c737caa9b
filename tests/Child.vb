Imports System.Diagnostics
Imports System.Reflection
Imports System.Runtime.CompilerServices

' The tests share the BOS tree and the aux_files ini and logo, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace Tests
    ''' <summary>
    ''' The program reads its own command line with Command(), so each test runs in a child
    ''' process of its own (this assembly's Main under Mono) that gets exactly the arguments a
    ''' user or BOS would give.
    ''' </summary>
    Public Module Child
        Const Key As String = "FRONTHANDPRINT_TEST"

        Function Main() As Integer
            Dim name As String = Environment.GetEnvironmentVariable(Key)
            Dim dot As Integer = name.LastIndexOf("."c)
            Dim test As Type = GetType(Child).Assembly.GetType(name.Substring(0, dot))
            Try
                test.GetMethod(name.Substring(dot + 1)).Invoke(Activator.CreateInstance(test), Nothing)
            Catch ex As TargetInvocationException
                Console.WriteLine(ex.InnerException.ToString & Environment.NewLine & "Messages seen:" & Environment.NewLine & String.Join(Environment.NewLine, Ui.Seen))
                Environment.Exit(1)
            End Try
            Environment.Exit(0)
            Return 0
        End Function

        ''' <summary>
        ''' In the test run, runs the calling test again in a child process with the given command
        ''' line, fails when the child fails, and returns True. In the child it returns False, and
        ''' the test's own body runs.
        ''' </summary>
        Public Function Spawned(test As Object, Optional args As String = "", <CallerMemberName> Optional name As String = "") As Boolean
            If Environment.GetEnvironmentVariable(Key) IsNot Nothing Then Return False
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            Dim start As New ProcessStartInfo("mono", "--debug """ & Path.Combine(folder, "FrontHandPrint.Tests.exe") & """ " & args) With {
                .WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            start.EnvironmentVariables(Key) = test.GetType.FullName & "." & name
            start.EnvironmentVariables("MONO_IOMAP") = "all"
            ' Mono's file dialog keeps its last folder in $HOME/.mono/mwf_config; a home of the
            ' tests' own keeps a folder that a user or an earlier clone left there out of them.
            start.EnvironmentVariables("HOME") = folder
            start.EnvironmentVariables("LD_PRELOAD") = "libdds.so.0"
            Using p As Process = Process.Start(start)
                Dim output = p.StandardOutput.ReadToEndAsync(), errors = p.StandardError.ReadToEndAsync()
                If Not p.WaitForExit(180000) Then p.Kill()
                p.WaitForExit()
                Assert.True(p.ExitCode = 0, "exit " & p.ExitCode & ": " & output.Result & errors.Result)
            End Using
            Return True
        End Function
    End Module
End Namespace
