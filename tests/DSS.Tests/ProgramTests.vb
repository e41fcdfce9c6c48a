Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' DSS.exe started as a user starts it, in the stub LAN, with the settings of this test run.
''' </summary>
Public Class ProgramTests
    Inherits DssTest

    ''' <summary>
    ''' Runs the built DSS.exe under mono as a separate process, so its single-instance check and
    ''' self-restart really happen; the data folder and registry are those that Save readied.
    ''' </summary>
    Private Shared Function StartProgram() As Process
        Return Process.Start(New ProcessStartInfo("mono", $"""{IO.Path.Combine(Top, "src", "bin", "Debug", "net48", "DSS.exe")}""") With {.UseShellExecute = False})
    End Function

    Private Shared Function Instances() As Process()
        ' Finds each DSS.exe by its /proc cmdline, whose last argument ends with a NUL; this also
        ' catches an instance the program restarted itself, which no Process returned by
        ' StartProgram covers.
        Return Directory.GetDirectories("/proc").Where(Function(d) File.Exists($"{d}/cmdline") AndAlso File.ReadAllText($"{d}/cmdline").EndsWith($"DSS.exe{ChrW(0)}")).Select(Function(d) Process.GetProcessById(CInt(IO.Path.GetFileName(d)))).ToArray()
    End Function

    ''' <summary>
    ''' Kills every instance so the next test starts with none running.
    ''' </summary>
    Private Shared Sub EndAll()
        For Each objPRC As Process In Instances()
            objPRC.Kill()
            objPRC.WaitForExit()
        Next
    End Sub

    <Fact>
    Public Sub SecondStart_LogsAlreadyStartedAndEnds()
        Save("nas")
        Try
            StartProgram()
            Assert.True(Pump(Function() Log().Contains("* * * Program started"), 30))
            Using objSND As Process = StartProgram()
                Assert.True(objSND.WaitForExit(30000))
            End Using
            ' The second instance must log the refusal and still leave through the normal exit
            ' path, while the first keeps running.
            Assert.Matches("Program was already started(.|\n)*Database reorganized\.(.|\n)*\* \* \* Program ended", Log())
            Assert.Single(Instances())
        Finally
            EndAll()
        End Try
    End Sub

    <Fact>
    Public Sub PingThatThrows_LogsAndRestartsTheProgram()
        ' A host name that does not resolve makes the ping throw.
        Save("no-such-host")
        Try
            StartProgram()
            ' A second start line shows the restart happened; the new instance must not count the
            ' old one as running.
            Assert.True(Pump(Function() Regex.Matches(Log(), "\* \* \* Program started").Count = 2, 60))
            Assert.Matches("Exception: (.|\n)*Restart program(.|\n)*Program ended(.|\n)*Program started", Log())
            Assert.DoesNotContain("already started", Log())
            Assert.Single(Instances())
        Finally
            EndAll()
        End Try
    End Sub
End Class
