''' <summary>
''' Checks that a refused licence makes the add-in's initialisation show one message box and throw
''' with the same text, and that the import command afterwards opens no window; the collection runs
''' last.
''' </summary>
<Collection(LicenceTests.CollectionName)>
Public Class LicenceTests
    ''' <summary>
    ''' LicenceLastOrderer sorts collections by whether their display name equals this text, false
    ''' before true, so this text decides which collection goes last.
    ''' </summary>
    Public Const CollectionName As String = "Licence refused (runs last)"

    <Fact>
    Public Sub RefusedLicenceStopsTheLoadAndTheCommand()
        Ui.Run(Sub()
                   Dim thrown As Exception = Nothing
                   Dim boxes As List(Of String) = Ui.Answering(Sub() thrown = Record.Exception(Sub() Call New GpsImageLoad.GpsImageLoad_Initialize().Initialize()))
                   Assert.StartsWith("Fehler bei Registrierung der RalraTia-Lizenz", Assert.Single(boxes))
                   Assert.Equal("Fehler bei Registrierung der RalraTia-Lizenz", thrown.Message)
                   Assert.Null(Ui.OpenWindow())
               End Sub)
    End Sub
End Class
