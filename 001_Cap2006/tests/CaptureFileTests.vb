Imports System.IO
Imports Xunit

' Start, Init, Type 1 / Type 2 and the alarm log, on a meter folder picked with Start.
Public Class CaptureFileTests

    <Fact>
    Public Sub StartReadsTheMeterFolder()
        ' Start should fill the form and Module1 from this folder, and also from parm.txt one
        ' level up in the meters folder.
        Dim folder = NewFolder()
        File.WriteAllLines(Path.Combine(folder, "micro.txt"), {"Acme Power"})
        ' Sixteen ct.dat lines in CtLine's layout, with low limit 0 for every circuit and high
        ' limit 20 for circuit 3 and 999 elsewhere, so HL(3) should come back as "20".
        File.WriteAllLines(Path.Combine(folder, "ct.dat"), Enumerable.Range(1, 16).Select(Function(n) CtLine(n, 0, If(n = 3, 20, 999))))
        File.WriteAllLines(Path.Combine(folder, "micro.dat"), {" 12.75"})
        ' parm.txt sits in the meters folder above m123: its first line is a column ruler, and the
        ' second, "P1", is expected in parm01.
        File.WriteAllLines(Path.Combine(folder, "..", "parm.txt"), {"....+....1", "P1"})
        WriteCtcap(folder, False)
        Using form = Launch()
            Start(form, Path.Combine(folder, "ctcap.txt"))
            Assert.Equal(folder, form.TextBox1.Text)
            ' TextBox5 takes the picked folder's last name, m123.
            Assert.Equal("m123", form.TextBox5.Text)
            Assert.Equal("Acme Power", CoNameS)
            Assert.Equal("20", HL(3))
            Assert.Equal(12.75, SCAL)
            Assert.Equal("P1", parm01)
        End Using
        ' A file picked straight in the drive root has no meter folder above it, and Start must
        ' then leave FileNameS unset.
        Dim inRoot = Path.Combine(Path.GetPathRoot(folder), Path.GetRandomFileName())
        File.WriteAllText(inRoot, "")
        Try
            Using form = Launch()
                Start(form, inRoot)
                Assert.Null(FileNameS)
            End Using
        Finally
            ' The root file is removed even when an assertion fails, since it lies outside the
            ' temp folder.
            File.Delete(inRoot)
        End Try
    End Sub

    <Fact>
    Public Sub InitWritesTemplatesOnlyAtObsZero()
        Dim folder = NewFolder()
        WriteCtcap(folder, False)
        Using form = Launch()
            Start(form, Path.Combine(folder, "ctcap.txt"))
            ' With CheckBox1 on, Init writes the test templates only when the obs count in
            ' TextBox7 is 0, so at the form's starting value no testct.dat appears.
            form.CheckBox1.Checked = True
            form.Button5.PerformClick()
            Assert.False(File.Exists(Path.Combine(folder, "testct.dat")))
            form.TextBox7.Text = "0"
            form.Button5.PerformClick()
            ' Each of the 16 template lines ends with low 000, high 999 and blank padding.
            Assert.Equal(16, File.ReadAllLines(Path.Combine(folder, "testct.dat")).Count(Function(line) line.EndsWith(",000,999                       .")))
            Assert.StartsWith(" 12.75", File.ReadAllText(Path.Combine(folder, "testmicro.dat")))
            Assert.Contains("Voltronics Corp.", File.ReadAllLines(Path.Combine(folder, "testmicro.txt"))(0))
            ' With CheckBox1 off, Init must leave ct.dat with exactly the text of testct.dat.
            form.CheckBox1.Checked = False
            form.Button5.PerformClick()
            Assert.Equal(File.ReadAllText(Path.Combine(folder, "testct.dat")), File.ReadAllText(Path.Combine(folder, "ct.dat")))
        End Using
    End Sub

    ' Type 1 or Type 2 pressed three times: the format, then two batches; mm.db1's record holds circuit n in slot n.
    Private Sub AssertTypeWritesBatches(button As Func(Of Form1, Button), eight As Boolean, label As String, width As Integer)
        Dim folder = NewFolder()
        WriteCtcap(folder, eight)
        Using form = Launch()
            ' The obs count of 2 is set before Start, so the two batch presses count it down to
            ' "1" and then "0".
            form.TextBox7.Text = "2"
            Start(form, Path.Combine(folder, "ctcap.txt"))
            button(form).PerformClick()
            Assert.Equal(label, form.Label3.Text)
            button(form).PerformClick()
            Assert.Equal("We have a good reading ", form.Label5.Text)
            Assert.Equal("1", form.TextBox7.Text)
            Dim record = File.ReadAllLines(Path.Combine(folder, "mm.db1")).Last(Function(line) line <> "")
            ' The record opens with m123, the date, a six-digit time and a comma: 4 + 8 + 6 + 1 =
            ' 19 characters, so circuit 1 starts at column 20.
            Assert.Matches("^m123" & Date.Now.ToString("yyyyMMdd") & "\d{6},", record)
            For n = 1 To 16
                ' Each slot is a reading plus one separator, 18 + 1 = 19 for four fields and 40 +
                ' 1 = 41 for eight, so circuit 3 in the four-field case is Mid(record, 58, 18).
                Assert.Equal(Reading(n, eight), Mid(record, 20 + (n - 1) * width, width - 1))
            Next
            Assert.Equal(16, File.ReadAllLines(Path.Combine(folder, "micro2.cap")).Count(Function(line) line <> ""))
            ' This is usage.cap's length after one batch, used to show that the second batch
            ' appends to it.
            Dim usage = File.ReadAllText(Path.Combine(folder, "usage.cap")).Length
            button(form).PerformClick()
            Assert.Equal("0", form.TextBox7.Text)
            ' ct.cap holds just one batch in ctcap.txt order, each line ended by CR LF, with one
            ' more CR LF after the last.
            Assert.Equal(String.Join(vbCrLf, Circuits.Select(Function(n) Reading(n, eight))) & vbCrLf & vbCrLf, File.ReadAllText(Path.Combine(folder, "ct.cap")))
            Assert.True(File.ReadAllText(Path.Combine(folder, "usage.cap")).Length > usage)
        End Using
    End Sub

    <Fact>
    Public Sub Type1WritesFourFieldBatch()
        AssertTypeWritesBatches(Function(form) form.Button2, False, "mMI", 19)
    End Sub

    <Fact>
    Public Sub Type2WritesEightFieldBatch()
        AssertTypeWritesBatches(Function(form) form.Button3, True, "mMII", 41)
    End Sub

    <Fact>
    Public Sub AlarmsReachTheLog()
        Dim folder = NewFolder()
        WriteCtcap(folder, False)
        ' Circuit 5 gets low limit 90 and circuit 3 high limit 20, so these two, and no others,
        ' should raise alarms.
        File.WriteAllLines(Path.Combine(folder, "ct.dat"), Enumerable.Range(1, 16).Select(Function(n) CtLine(n, If(n = 5, 90, 0), If(n = 3, 20, 999))))
        Using form = Launch()
            Start(form, Path.Combine(folder, "ctcap.txt"))
            form.Button2.PerformClick()
            form.Button2.PerformClick()
            Dim alarms = form.ListBox2.Items.Cast(Of String)().ToList()
            ' The first press reads the format and the second the batch, and that batch gives
            ' exactly these two alarm lines, circuit 3 first.
            Assert.Equal(2, alarms.Count)
            Assert.StartsWith("03 high m123", alarms(0))
            Assert.StartsWith("05 low  m123", alarms(1))
            Dim log = File.ReadAllLines(Path.Combine(folder, "alarmlog.txt"))
            Assert.Contains(alarms(0), log)
            Assert.Contains(alarms(1), log)
            ' After a third press, the list box and the log's nonblank lines must agree line for
            ' line.
            form.Button2.PerformClick()
            Assert.Equal(form.ListBox2.Items.Cast(Of String)(), File.ReadAllLines(Path.Combine(folder, "alarmlog.txt")).Where(Function(line) line <> ""))
        End Using
    End Sub

    <Fact>
    Public Sub TypeStopsAtTheEofLine()
        Dim folder = NewFolder()
        ' There are only two readings, then an "eof" line, and cnt1 must count both without a file
        ' problem being reported.
        File.WriteAllLines(Path.Combine(folder, "ctcap.txt"), {"sync", Reading(9, False), Reading(3, False), "eof"})
        Using form = Launch()
            Start(form, Path.Combine(folder, "ctcap.txt"))
            form.Button2.PerformClick()
            form.Button2.PerformClick()
            Assert.Equal(2L, cnt1)
            Assert.NotEqual("Problem with file ctcap.txt - eof", form.TextBox6.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TypeReportsMissingFolderAndFile()
        Using form = Launch()
            ' With no folder picked, a second press after clearing TextBox6 must write the
            ' no-folder message again.
            form.Button2.PerformClick()
            form.TextBox6.Text = ""
            form.Button2.PerformClick()
            Assert.Equal("No folder selected.", form.TextBox6.Text)
        End Using
        Dim folder = NewFolder()
        ' The folder holds no ctcap.txt, so Type 1 must report the file problem rather than read
        ' other.txt.
        File.WriteAllText(Path.Combine(folder, "other.txt"), "")
        Using form = Launch()
            Start(form, Path.Combine(folder, "other.txt"))
            form.Button2.PerformClick()
            form.Button2.PerformClick()
            Assert.Equal("Problem with file ctcap.txt - eof", form.TextBox6.Text)
        End Using
    End Sub

End Class
