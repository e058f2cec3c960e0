Imports System.IO
Imports Xunit

' The console reader, from the meter that stubs/meter stands in for.
Public Class ReaderTests

    ' The lines that stubs/meter sends. A test that opens a port runs only inside it.
    Private Shared Function MeterReadings() As String
        MeterReadings = Environment.GetEnvironmentVariable("METER_READINGS")
        If MeterReadings Is Nothing Then Assert.Fail("This test opens a serial port: run it inside stubs/meter.")
    End Function

    ' A new working folder in the temp folder.
    Private Shared Function NewFolder() As String
        NewFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(NewFolder)
    End Function

    <Fact>
    Public Sub MainWritesSeventeenMeterLines()
        Dim readings = MeterReadings()
        Dim folder = NewFolder()
        Directory.SetCurrentDirectory(folder)
        Module1.Main()
        Dim lines = File.ReadAllLines("ctcap.txt")
        Assert.Equal(17, lines.Length)
        Assert.All(lines, Sub(line) Assert.Contains(line, File.ReadAllLines(readings)))
    End Sub

    ' A meter that sends three lines and falls silent: stubs/meter again, reading its lines from a pipe this test holds open.
    <Fact>
    Public Sub MainStopsWhenTheMeterFallsSilent()
        Dim sent = File.ReadAllLines(MeterReadings()).Take(3)
        Dim folder = NewFolder()
        Dim stubs = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(stubs, "stubs", "meter"))
            stubs = Path.GetDirectoryName(stubs)
        Loop
        Dim pipe = Path.Combine(folder, "readings")
        Process.Start("mkfifo", pipe).WaitForExit()
        Dim run = Process.Start(New ProcessStartInfo(Path.Combine(stubs, "stubs", "meter"), String.Format("{0} timeout 30 mono ""{1}""", pipe, GetType(Module1).Assembly.Location)) With {.WorkingDirectory = folder, .UseShellExecute = False})
        Using writer As New StreamWriter(pipe)
            writer.Write(String.Join(vbLf, sent) & vbLf)
            writer.Flush()
            run.WaitForExit()
            File.Delete(pipe)
        End Using
        Assert.Equal(0, run.ExitCode)
        Assert.Equal(sent.Concat(Enumerable.Repeat("", 14)), File.ReadAllLines(Path.Combine(folder, "ctcap.txt")))
    End Sub

End Class
