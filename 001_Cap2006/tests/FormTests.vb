Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    <Fact>
    Public Sub LaunchShowsNoFolderPrompt()
        ' A fresh launch, before any Start, already shows the no-folder message in TextBox6.
        Using form = Launch()
            Assert.Equal("No folder selected.", form.TextBox6.Text)
        End Using
    End Sub

End Class
