Imports System.IO
Imports Xunit

' Capture, from the meter that stubs/meter stands in for.
Public Class MeterTests

    <Fact>
    Public Sub CaptureReadsTheMeterIntoTheFolder()
        ' This fails at once outside stubs/meter, which records what it received and lists the
        ' lines it sends in METER_READINGS.
        Dim received = MeterReceived()
        Dim readings = File.ReadAllLines(Environment.GetEnvironmentVariable("METER_READINGS"))
        Dim folder = NewFolder()
        ' An empty ctcap.txt gives Start a file to pick, and Capture must fill it with a sync line
        ' and 16 readings, 17 lines in all.
        File.WriteAllText(Path.Combine(folder, "ctcap.txt"), "")
        Using form = Launch()
            form.TextBox7.Text = "2"
            Start(form, Path.Combine(folder, "ctcap.txt"))
            form.TextBox3.Text = "A1"
            Dim before = File.ReadAllText(received)
            form.Button4.PerformClick()
            ' Capture first sends TextBox3's text to the meter, ended by LF.
            Assert.Equal(before & "A1" & vbLf, File.ReadAllText(received))
            Assert.Equal("0", form.TextBox7.Text)
            Dim lines = File.ReadAllLines(Path.Combine(folder, "ctcap.txt"))
            Assert.Equal(17, lines.Length)
            Assert.Equal(lines.Skip(1), form.ListBox1.Items.Cast(Of String)().Skip(1).Take(16))
            Dim records = File.ReadAllLines(Path.Combine(folder, "mm.db1")).Where(Function(line) line <> "")
            Assert.Equal(2, records.Count())
            For n = 1 To 16
                Dim circuit = n
                ' In the last record, each 18-character slot must equal the meter line whose
                ' leading number is that circuit.
                Assert.Equal(readings.Single(Function(reading) Val(reading) = circuit), Mid(records.Last(), 20 + (n - 1) * 19, 18))
            Next
        End Using
        Dim sent = File.ReadAllText(received)
        folder = NewFolder()
        File.WriteAllText(Path.Combine(folder, "ctcap.txt"), "")
        Using form = Launch()
            Start(form, Path.Combine(folder, "ctcap.txt"))
            ' A fresh form with TextBox3 untouched sends nothing, yet still captures 17 lines.
            form.Button4.PerformClick()
            Assert.Equal(sent, File.ReadAllText(received))
            Assert.Equal(17, File.ReadAllLines(Path.Combine(folder, "ctcap.txt")).Length)
            Assert.Equal("0", form.TextBox7.Text)
        End Using
    End Sub

End Class
