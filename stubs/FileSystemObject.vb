' Stand-in for the Windows COM class Scripting.FileSystemObject, which these machines lack: CreateTextFile
' alone, giving a writer whose WriteLine ends each line in CR LF, as the COM class's text files do.
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function CreateTextFile(ByVal path As String, ByVal overwrite As Boolean) As IO.StreamWriter
        CreateTextFile = New IO.StreamWriter(New IO.FileStream(path, If(overwrite, IO.FileMode.Create, IO.FileMode.CreateNew)))
        CreateTextFile.NewLine = vbCrLf
    End Function

End Class
