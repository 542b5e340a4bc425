Imports System.Threading

''' <summary>
''' Runs test code on one thread with a message loop, as the programs run; Dialogs answers the
''' message boxes and dialogs they open there.
''' </summary>
Public Module UI
    Private host As Form
    Private t As Thread

    Private Sub Start()
        Dim ready As New ManualResetEvent(False)
        t = New Thread(Sub()
                                host = New Form With {.ShowInTaskbar = False}
                                Dim h = host.Handle
                                StartAnswering()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
    End Sub

    Public Sub [Stop]()
        If host Is Nothing Then Return
        host.Invoke(New MethodInvoker(Sub()
                                          For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                              f.Dispose()
                                          Next
                                          Application.ExitThread()
                                      End Sub))
        t.Join(10000)
        host = Nothing
    End Sub

    ''' <summary>Runs action on the UI thread and waits for it; its exception is rethrown here.</summary>
    Public Sub Run(action As Action)
        If host Is Nothing Then Start()
        Dim failure As Exception = Nothing
        host.Invoke(New MethodInvoker(Sub()
                                          Try
                                              action()
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub))
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Returns what f gives on the UI thread (where the programs' default form instances live).</summary>
    Public Function [Get](Of T)(f As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = f())
        Return result
    End Function

    ''' <summary>Clicks c as a user does (its Click event through OnClick), on the UI thread.</summary>
    Public Sub Click(c As Control)
        Run(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty}))
    End Sub

    ''' <summary>Clears what earlier tests left: messages, answers, dialog handler.</summary>
    Public Sub Reset()
        Messages.Clear()
        Answers.Clear()
        OnDialog = Nothing
        OnMessage = Nothing
    End Sub

    ''' <summary>Lets the UI thread handle its events until condition holds (10 seconds at most).</summary>
    Public Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until = Now.AddSeconds(10)
        Do Until [Get](condition) OrElse Now > until
            Thread.Sleep(50)
        Loop
        Return [Get](condition)
    End Function
End Module

''' <summary>
''' After the UI tests, closes the forms left open and ends the UI thread's message loop, so that the
''' test domain unloads without waiting on them.
''' </summary>
<Xunit.CollectionDefinition("UI")>
Public Class UIShutdown
    Implements IDisposable, Xunit.ICollectionFixture(Of UIShutdown)

    Public Sub Dispose() Implements IDisposable.Dispose
        UI.Stop()
    End Sub
End Class
