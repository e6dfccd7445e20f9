' Stand-in for AutoCAD's managed API, parts Autodesk.AutoCAD.Runtime, ApplicationServices and
' EditorInput: the open documents, the command line (standard output) and modeless windows,
' with the members that the add-in and the host example call. Not Autodesk's code.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.Runtime
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface
    ''' <summary>Nothing of this namespace is called; the add-in only imports it.</summary>
    Friend Module NamespaceHolder
    End Module
End Namespace

Namespace Autodesk.AutoCAD.EditorInput
    ''' <summary>The command line: what is written goes to standard output.</summary>
    Public Class Editor
        Public Sub WriteMessage(message As String)
            Console.Write(message)
        End Sub

        ''' <summary>Nothing is drawn in this stand-in, so there is nothing to regenerate.</summary>
        Public Sub Regen()
        End Sub

        Public Sub PostCommandPrompt()
            Console.Write(vbLf & "Command: ")
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()
        Private Shared ReadOnly pSystemVariables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"ACADPREFIX", ""}}

        ''' <summary>Shows the window without waiting for it; the host's message loop serves it.</summary>
        Public Shared Sub ShowModelessDialog(formToShow As System.Windows.Forms.Form)
            formToShow.Show()
        End Sub

        Public Shared Function GetSystemVariable(name As String) As Object
            Return pSystemVariables(name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            pSystemVariables(name) = value
        End Sub
    End Class

    Public Class DocumentCollection
        Public ReadOnly Property MdiActiveDocument As Document

        ''' <summary>Opens a new empty drawing and makes it the active one.</summary>
        Public Function Add(templateFileName As String) As Document
            _MdiActiveDocument = New Document()
            Return _MdiActiveDocument
        End Function
    End Class

    Public Class Document
        Public ReadOnly Property Database As New Database(True, False)
        Public ReadOnly Property Editor As New EditorInput.Editor()

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function
    End Class

    ''' <summary>Only one thread works on a drawing here, so the lock guards nothing.</summary>
    Public Class DocumentLock
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
