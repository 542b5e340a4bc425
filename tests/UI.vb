Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs test code on one thread with a message loop, as the programs run, and answers the modal
''' message boxes and dialogs they open: each message box's text is kept in Messages and answered
''' from Answers (OK/Yes when empty); any other modal form is handed to OnDialog.
''' </summary>
Public Module UI
    Public Messages As New List(Of String)
    Public Answers As New Queue(Of DialogResult)
    Public OnDialog As Action(Of Form)

    Private host As Form
    Private ReadOnly seen As New HashSet(Of Form)

    Private Sub Start()
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                host = New Form With {.ShowInTaskbar = False}
                                Dim h = host.Handle
                                Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                                AddHandler timer.Tick, AddressOf Answer
                                timer.Start()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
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

    ''' <summary>Clears what earlier tests left: messages, answers, dialog handler.</summary>
    Public Sub Reset()
        Messages.Clear()
        Answers.Clear()
        OnDialog = Nothing
    End Sub

    ''' <summary>Lets the UI thread handle its pending events for ms milliseconds.</summary>
    Public Sub Pump(ms As Integer)
        Dim until = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        seen.RemoveWhere(Function(x) Not x.Visible)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse seen.Contains(f) Then Continue For
            If f.GetType().FullName = "System.Windows.Forms.MessageBox+MessageBoxForm" Then
                seen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf OnDialog IsNot Nothing Then
                seen.Add(f)
                OnDialog(f)
            End If
        Next
    End Sub
End Module
