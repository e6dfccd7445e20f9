' Host example: does AutoCAD's part for the add-in, on the AutoCAD stand-in. It opens a new empty
' drawing, loads TORTERIOGpsImage.dll, calls Initialize of each IExtensionApplication in it (a
' throw there means that the add-in did not load), then runs the commands typed on standard
' input, serving the add-in's modeless windows, until the input ends and no window is open.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Runtime
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Module AcadHost
    Function Main() As Integer
        AcadApp.DocumentManager.Add("")
        Dim addIn As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORTERIOGpsImage.dll"))
        For Each extension As Type In addIn.GetTypes().Where(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso t.IsClass)
            Try
                CType(Activator.CreateInstance(extension), IExtensionApplication).Initialize()
            Catch ex As System.Exception
                Console.WriteLine("The add-in TORTERIOGpsImage.dll did not load: " & ex.Message)
                Return 1
            End Try
        Next

        Dim commands = addIn.GetTypes().SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.Static)) _
                                       .Where(Function(m) m.GetCustomAttribute(Of CommandMethodAttribute)() IsNot Nothing) _
                                       .ToDictionary(Function(m) m.GetCustomAttribute(Of CommandMethodAttribute)().GlobalName, StringComparer.OrdinalIgnoreCase)

        ' Standard input is read on its own thread, so that the windows are served while it waits.
        Dim typed As New BlockingCollection(Of String)
        Dim reader As New Threading.Thread(Sub()
                                               Dim line As String = Console.ReadLine()
                                               While line IsNot Nothing
                                                   typed.Add(line.Trim())
                                                   line = Console.ReadLine()
                                               End While
                                               typed.CompleteAdding()
                                           End Sub) With {.IsBackground = True}
        Console.Write("Command: ")
        reader.Start()
        Do
            Dim commandName As String = Nothing
            If typed.TryTake(commandName, 20) Then
                If commands.ContainsKey(commandName) Then
                    commands(commandName).Invoke(Nothing, Nothing)
                ElseIf commandName.Length > 0 Then
                    Console.WriteLine("Unknown command """ & commandName & """.")
                End If
                Console.Write("Command: ")
            End If
            System.Windows.Forms.Application.DoEvents()
        Loop Until typed.IsCompleted AndAlso System.Windows.Forms.Application.OpenForms.Count = 0
        Console.WriteLine()
        Return 0
    End Function
End Module
