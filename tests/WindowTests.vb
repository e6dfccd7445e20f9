Public Class WindowTests
    <Fact>
    Public Sub CommandShowsOneWindowAndANewOneAfterClosing()
        Ui.Run(Sub()
                   Dim first As F_Main = Ui.OpenWindow()
                   Assert.True(first.Visible)
                   Assert.Same(first, Ui.OpenWindow())
                   first.Close()
                   Dim second As F_Main = Ui.OpenWindow()
                   Assert.NotSame(first, second)
                   Assert.True(second.Visible)
               End Sub)
    End Sub
End Class
