' Captures up to 17 text lines from the first serial port listed and saves them to ctcap.txt. Main
' opens that port at 300 baud, 8N1, then runs Read on a second thread and joins it before closing
' the port. Read fills the shared st2 array from index 1 and then calls Out1 to write it, so it
' needs Main to have set the counters and opened comport1 first.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading

Module Module1

    <STAThread()> _
    Sub Main()

        Cap1.Main()
    End Sub

    Public Class Cap1
        Shared comport1 As SerialPort
        Shared i, j, k, eoj As Integer
        Shared st1 As String
        Shared st2(17) As String
        Public Shared Sub Main()

            Dim portName As String
            Dim port(100) As String
            Dim readThread As New Thread(AddressOf Read)
            Dim ports() As String

            eoj = 0
            i = 0
            j = 0
            k = 16

            ports = SerialPort.GetPortNames()

            For Each portName In ports
                Console.WriteLine("   {0}", portName)
                i = i + 1
                ' i is raised before storing, so port names start at index 1.
                port(i) = portName
            Next
            ' With no ports, port(1) stays Nothing, which VB treats as equal to "".
            If port(1) = "" Then
                Console.WriteLine("No port available")
                Exit Sub
            End If

            ' Create a new SerialPort object.
            comport1 = New SerialPort(port(1), 300, Parity.None, 8, StopBits.One)
            comport1.ReadTimeout = 500
            comport1.WriteTimeout = 500
            comport1.Open()

            readThread.Start()
            ' Join holds Main until Read has also written the file, so Close cannot cut off a
            ' read.
            readThread.Join()


            comport1.Close()


        End Sub

        Public Shared Sub Read()
            Do While eoj = 0
                ' With k at 16, the loop ends once j reaches 17, the top index of st2.
                If j > k Then
                    eoj = 1
                    Exit Do
                End If
                ' ReadLine throws TimeoutException after the 500 ms ReadTimeout, and the loop goes
                ' on waiting; once lines have come in, a timeout with nothing waiting means the
                ' meter has stopped sending, and the lines read so far are written.
                Try
                    st1 = comport1.ReadLine
                    Console.WriteLine(st1)
                    j = j + 1
                    st2(j) = st1
                Catch ex As TimeoutException
                    If j > 0 And comport1.BytesToRead = 0 Then eoj = 1
                End Try
            Loop
            Out1()
        End Sub

        Public Shared Sub Out1()
            Dim eol As String
            Dim filename As String
            Dim newStreamWriter As StreamWriter
            eol = vbCrLf
            filename = "ctcap.txt"
            Try
                newStreamWriter = New StreamWriter(filename)
                i = 1
                ' Writes entries 1 to 17; entries never filled print as empty lines.
                Do While i < 18
                    newStreamWriter.Write(st2(i) + eol)
                    i = i + 1
                Loop
                newStreamWriter.Close()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Sub


    End Class

End Module
