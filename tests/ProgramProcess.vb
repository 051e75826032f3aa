Imports System.IO
Imports System.Reflection

''' <summary>
''' Runs a test of the program's own code in a process of its own, started from the test output
''' folder as the program is started from its folder, so that Application.StartupPath finds config\,
''' xml\, images\ and reports\ there. Each such process has its own empty Documents folder (HOME)
''' and registry, as a fresh installation has.
''' </summary>
Public Module ProgramProcess

    Private bInProgramProcess As Boolean = False

    ''' <summary>
    ''' The program process: runs the one test named by its class and method.
    ''' </summary>
    Public Function Main(ByVal args() As String) As Integer
        bInProgramProcess = True
        Dim oTestClass As Type = GetType(ProgramProcess).Assembly.GetType(args(0))
        Try
            oTestClass.GetMethod(args(1)).Invoke(Activator.CreateInstance(oTestClass), Nothing)
            Return 0
        Catch ex As TargetInvocationException
            Console.Error.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Called first by a test of the program. In the test host it runs the calling test in a
    ''' program process, fails with that process's error, and returns True so that the caller
    ''' stops; in the program process it returns False so that the test goes on.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function RanInProgramProcess() As Boolean
        If bInProgramProcess Then Return False

        Dim oTest As MethodBase = New StackFrame(1).GetMethod()
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "hos-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(sFolder, "registry"))
        Dim oStart As New ProcessStartInfo("mono", """" & GetType(ProgramProcess).Assembly.Location & """ " & oTest.DeclaringType.FullName & " " & oTest.Name)
        With oStart
            .UseShellExecute = False
            .RedirectStandardError = True
            .RedirectStandardOutput = True
            .EnvironmentVariables("HOME") = sFolder
            .EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(sFolder, "registry")
            .EnvironmentVariables("MONO_IOMAP") = "all"
        End With
        Using oProcess As Process = Process.Start(oStart)
            Dim oOutput = oProcess.StandardOutput.ReadToEndAsync()
            Dim oError = oProcess.StandardError.ReadToEndAsync()
            If Not oProcess.WaitForExit(180000) Then
                oProcess.Kill()
                Assert.Fail(oTest.Name & " did not finish within 3 minutes.")
            End If
            If oProcess.ExitCode <> 0 Then Assert.Fail(oError.Result & vbLf & oOutput.Result)
        End Using
        Return True
    End Function

End Module
