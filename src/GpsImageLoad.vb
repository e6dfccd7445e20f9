' Gates an AutoCAD extension behind a registration check that runs when the assembly loads, and
' offers one command that opens the main form as a modeless dialog. The shared flag pIsRegistered
' starts true and is set by the check in Initialize. The command reads it and does nothing unless
' the check passed.
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports TORTERIO.TORTERIOAcadConn

Public Class GpsImageLoad
    Private Shared pIsRegistered As Boolean = True
    Private Shared Function getCurrentDoc() As Document
        Return TORTERIOAcConn.AcadDocument_Current
    End Function
    Private Shared Function getCurrentDocEditor() As Editor
        Return TORTERIOAcConn.AcadDocEditor_Current
    End Function


    Public Class GpsImageLoad_Initialize
        Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

        Public Sub Initialize() Implements IExtensionApplication.Initialize
            Dim fi = New FileInfo(Reflection.Assembly.GetExecutingAssembly.Location)
            ' The check runs only while the flag is still true. It is passed the major version and
            ' the assembly file's last write date, formatted as yyyyMMdd digits.
            If pIsRegistered Then pIsRegistered = RegUpdate.Registration.Registration.TORTERIO_isregistered("RalraTia", "5009", My.Application.Info.Version.Major.ToString, fi.LastWriteTime.ToString("yyyyMMdd"), False, False, "", False)
            If pIsRegistered Then
            Else
                MsgBox("Fehler bei Registrierung der RalraTia-Lizenz" & vbCrLf & "Bitte kontaktieren Sie den Support (hotline@support.example)")
                Terminate()
                Throw New System.Exception("Fehler bei Registrierung der RalraTia-Lizenz")
            End If
        End Sub

        Public Sub Terminate() Implements IExtensionApplication.Terminate

        End Sub
    End Class

    Public Class GpsImageLoad_Commands
        Private Shared pImportFormObj As F_Main = Nothing

        <CommandMethod("RalraTia_ImportDialog")>
        Public Shared Sub RalraTia_ImportDialog()
            If pIsRegistered = True Then
                Try
                    ' A new form is built only when none exists or the previous one was closed and
                    ' disposed, so repeated commands show the same window again.
                    If pImportFormObj Is Nothing OrElse pImportFormObj.IsDisposed Then pImportFormObj = New F_Main()
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(pImportFormObj)
                Catch ex As System.Exception
                    MsgBox("Form load failed" & vbCrLf & ex.Message)
                End Try
            End If
        End Sub
    End Class

End Class
