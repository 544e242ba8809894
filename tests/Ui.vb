Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test body on one long-lived UI thread, so that the forms, their timers and the
''' program's mutex all live on the same thread, and answers modal dialogs as a user would.
''' </summary>
Module Ui
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private Worker As Thread

    Public Sub Run(ByVal body As Action)
        SyncLock Work
            If Worker Is Nothing Then
                Worker = New Thread(Sub()
                                        For Each a In Work.GetConsumingEnumerable()
                                            a()
                                        Next
                                    End Sub)
                Worker.IsBackground = True
                Worker.SetApartmentState(ApartmentState.STA)
                Worker.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        Work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        If Not done.WaitOne(120000) Then Throw New TimeoutException("UI thread did not finish")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Runs act while a timer waits for each visible form that isTarget accepts and hands it to
    ''' answer once. Returns how many such forms appeared.
    ''' </summary>
    Private Function Answering(ByVal isTarget As Func(Of Form, Boolean), ByVal answer As Action(Of Form), ByVal act As Action) As Integer
        Dim answered As New List(Of Form)
        Dim failure As Exception = Nothing
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim found = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso isTarget(f) AndAlso Not answered.Contains(f))
                                If found IsNot Nothing Then
                                    answered.Add(found)
                                    Try
                                        answer(found)
                                    Catch ex As Exception
                                        ' A failed check inside the dialog closes it and fails the test.
                                        failure = ex
                                        found.DialogResult = DialogResult.Cancel
                                    End Try
                                End If
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        Return answered.Count
    End Function

    ''' <summary>
    ''' Runs act, answers each message box it shows with the given result and returns their texts.
    ''' </summary>
    Public Function Messages(ByVal result As DialogResult, ByVal act As Action) As List(Of String)
        Dim texts As New List(Of String)
        Answering(Function(f) f.GetType().Name = "MessageBoxForm",
                  Sub(f)
                      ' Mono's message box keeps its text in this field.
                      texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                      f.DialogResult = result
                  End Sub, act)
        Return texts
    End Function

    Public Function Message(ByVal result As DialogResult, ByVal act As Action) As String
        Return Messages(result, act).SingleOrDefault()
    End Function

    ''' <summary>
    ''' Runs act and answers the dialog of type T that it shows. Returns whether it appeared.
    ''' </summary>
    Public Function Dialog(Of T As Form)(ByVal answer As Action(Of T), ByVal act As Action) As Boolean
        Return Answering(Function(f) TypeOf f Is T, Sub(f) answer(DirectCast(f, T)), act) = 1
    End Function

    ''' <summary>
    ''' Calls a member the program reaches only through its own events, such as FileOpen or a
    ''' control's OnDragDrop.
    ''' </summary>
    Public Function CallHidden(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Public Sub Drop(ByVal target As Control, ByVal ParamArray files() As String)
        Dim data As New DataObject(DataFormats.FileDrop, files)
        CallHidden(target, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy))
    End Sub

    Public Sub Pump(ByVal milliseconds As Integer)
        Dim start As Integer = Environment.TickCount
        While Environment.TickCount - start < milliseconds
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' A new empty folder for one test's files.
    ''' </summary>
    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "MKAConvTest-" & Path.GetRandomFileName())).FullName
    End Function

    Public Function WriteFile(ByVal folder As String, ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function
End Module

''' <summary>
''' Each test starts from the default settings with a new folder of its own, and leaves no log in
''' the program folder.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Ui.NewFolder()

    Public Sub New()
        MKAConv.My.Settings.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(Path.Combine(Application.StartupPath, "MKAConvSystem.log"))
        Directory.Delete(Folder, True)
    End Sub

    Protected Function Cue(ByVal name As String, ByVal ParamArray lines() As String) As String
        Return Ui.WriteFile(Folder, name, String.Join(vbCrLf, lines) & vbCrLf)
    End Function
End Class
