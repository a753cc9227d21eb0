Imports Xunit.Runners

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'テストを自分で実行する：xunit のランナーは Mono で動かないため
Public Module Program
    Public Function Main() As Integer
        Dim intPassed, intFailed As Integer
        Dim evtDone As New Threading.ManualResetEvent(False)
        ' ThrowException lets an exception raised on a form reach the running test instead of
        ' Windows Forms' own handler.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        Using runner = AssemblyRunner.WithoutAppDomain(GetType(Program).Assembly.Location)
            ' The counters are updated from runner callbacks. Parallelization is disabled for the
            ' assembly, so tests run one after another.
            runner.OnTestPassed = Sub(info) intPassed += 1
            runner.OnTestFailed = Sub(info)
                                      intFailed += 1
                                      Console.WriteLine("FAIL " & info.TestDisplayName & ": " & info.ExceptionMessage & vbLf & info.ExceptionStackTrace)
                                  End Sub
            runner.OnExecutionComplete = Sub(info) evtDone.Set()
            runner.Start()
            ' Waits for the completion callback, then polls until Idle, because disposing an
            ' AssemblyRunner that is not idle throws.
            evtDone.WaitOne()
            While runner.Status <> AssemblyRunnerStatus.Idle
                Threading.Thread.Sleep(100)
            End While
        End Using
        Console.WriteLine(intPassed & " passed, " & intFailed & " failed")
        ' Returns exit code 1 if any test failed, otherwise 0.
        Return If(intFailed > 0, 1, 0)
    End Function
End Module
