''' <summary>The program starts as it starts itself, with its database profiles.</summary>
<Collection("program")>
Public Class StartTests
    <Fact>
    Public Sub StartShowsProfileTreeAndConnectsToTheDatabase()
        ResetDatabase()
        Dim main As frmMain = StartProgram()
        Try
            Ui(Sub()
                   Assert.Equal(LIB_TITLE_APPLICATION & " - " & StrDCSVersion, main.Text)
                   Assert.Equal(1, main.TreeView.Nodes.Count)
                   Assert.Equal("DB01", main.TreeView.Nodes(0).Text)
                   ' state icon 1: the profile's connection test passed on the local database
                   Assert.Equal(1, main.TreeView.Nodes(0).StateImageIndex)
                   Assert.Contains("No current campaign", main.TextBoxMes.Text)
               End Sub)
        Finally
            QuitProgram()
        End Try
    End Sub
End Class
