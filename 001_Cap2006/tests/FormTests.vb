Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    <Fact>
    Public Sub LaunchShowsNoFolderPrompt()
        FileNameS = ""
        Using form As New Form1
            form.Show()
            Assert.Equal("No folder selected.", form.TextBox6.Text)
        End Using
    End Sub

End Class
