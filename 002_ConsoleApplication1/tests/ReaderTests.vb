Imports System.IO
Imports Xunit

' The console reader, from the meter that stubs/meter stands in for.
Public Class ReaderTests

    <Fact>
    Public Sub MainWritesSeventeenMeterLines()
        Dim readings = Environment.GetEnvironmentVariable("METER_READINGS")
        If readings Is Nothing Then Assert.Fail("This test opens a serial port: run it inside stubs/meter.")
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        Module1.Main()
        Dim lines = File.ReadAllLines("ctcap.txt")
        Assert.Equal(17, lines.Length)
        Assert.All(lines, Sub(line) Assert.Contains(line, File.ReadAllLines(readings)))
    End Sub

End Class
