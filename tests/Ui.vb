Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Xunit.Abstractions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("TORTERIO.GpsImage.LicenceLastOrderer", "TORTERIOGpsImage.Tests")>

''' <summary>
''' Runs the tests on one thread that serves Windows Forms, as the host's thread does, and does the
''' user's part: opening the window through the command and answering message boxes.
''' </summary>
Friend Module Ui
    Private ReadOnly pWork As New BlockingCollection(Of Action)
    Private ReadOnly pThread As Thread = startThread()

    Friend ReadOnly Property Photos As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "photos")

    Private Function startThread() As Thread
        Dim worker As New Thread(Sub()
                                     For Each work As Action In pWork.GetConsumingEnumerable()
                                         work()
                                     Next
                                 End Sub) With {.IsBackground = True}
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
        Return worker
    End Function

    ''' <summary>Runs the test body on the window thread, with default settings and a new empty drawing.</summary>
    Sub Run(body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Using done As New ManualResetEventSlim()
            pWork.Add(Sub()
                          Try
                              ForgetSettings()
                              Application.DocumentManager.Add("")
                              body()
                          Catch ex As Exception
                              failure = ExceptionDispatchInfo.Capture(ex)
                          Finally
                              For Each openForm As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                  openForm.Close()
                              Next
                              done.Set()
                          End Try
                      End Sub)
            done.Wait()
        End Using
        failure?.Throw()
    End Sub

    ''' <summary>Starts as a new user: deletes the settings file that Mono keeps for the tests, and reloads.</summary>
    Private Sub ForgetSettings()
        For Each company As String In Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)).GetDirectories().Select(Function(d) d.FullName)
            For Each settingsFolder As String In Directory.GetDirectories(company, "TORTERIOGpsImage.Tests*")
                Directory.Delete(settingsFolder, True)
            Next
        Next
        My.MySettings.Default.Reload()
    End Sub

    ''' <summary>Runs the command as a user types it and returns the add-in's window, if it opened one.</summary>
    Function OpenWindow() As F_Main
        GpsImageLoad.GpsImageLoad_Commands.RalraTia_ImportDialog()
        System.Windows.Forms.Application.DoEvents()
        Return System.Windows.Forms.Application.OpenForms.OfType(Of F_Main)().SingleOrDefault()
    End Function

    ''' <summary>The tree node at the path of node texts.</summary>
    Function Node(window As F_Main, ParamArray names() As String) As ImgTreeNode
        Dim nodes As TreeNodeCollection = window.TREE_Files.Nodes
        Dim found As TreeNode = Nothing
        For Each name As String In names
            found = nodes.Cast(Of TreeNode).Single(Function(n) n.Text = name)
            nodes = found.Nodes
        Next
        Return CType(found, ImgTreeNode)
    End Function

    ''' <summary>Runs the action, closing each message box that it shows; returns their texts.</summary>
    Function Answering(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using closer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                            texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>What the action writes on the command line.</summary>
    Function CommandLine(action As Action) As String
        Dim previous As TextWriter = Console.Out
        Using written As New StringWriter()
            Console.SetOut(written)
            Try
                action()
            Finally
                Console.SetOut(previous)
            End Try
            Return written.ToString()
        End Using
    End Function
End Module

''' <summary>The refused licence stays refused for the rest of the run, so its test runs last.</summary>
Public Class LicenceLastOrderer
    Implements ITestCollectionOrderer

    Public Function OrderTestCollections(testCollections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return testCollections.OrderBy(Function(c) c.DisplayName = LicenceTests.CollectionName)
    End Function
End Class
