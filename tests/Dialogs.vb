Imports System.Reflection

''' <summary>
''' Answers the modal message boxes and dialogs that a program opens, on its UI thread: each message
''' box's text is kept in Messages and answered from Answers (OK when empty); any other modal form is
''' handed to OnDialog.
''' </summary>
Public Module Dialogs
    Public Messages As New List(Of String)
    Public Answers As New Queue(Of DialogResult)
    Public OnDialog As Action(Of Form)
    Public OnMessage As Action(Of String)

    Private ReadOnly seen As New HashSet(Of Form)

    ''' <summary>Starts answering on the calling thread, which must run a message loop.</summary>
    Public Sub StartAnswering()
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        seen.RemoveWhere(Function(x) x.IsDisposed OrElse Not x.Modal)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' a dialog is answered once shown, its Load done (Mono's Form keeps that in shown_raised)
            If Not f.Modal OrElse Not f.Visible OrElse seen.Contains(f) OrElse
                Not CBool(GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)) Then Continue For
            If f.GetType().FullName = "System.Windows.Forms.MessageBox+MessageBoxForm" Then
                seen.Add(f)
                Dim text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Messages.Add(text)
                If OnMessage IsNot Nothing Then OnMessage(text)
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf OnDialog IsNot Nothing Then
                seen.Add(f)
                ' a default instance shown again is a new dialog
                AddHandler f.FormClosed, Sub() seen.Remove(f)
                ' posted, so that this timer goes on answering the message boxes the handler opens
                Dim handler = OnDialog
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        handler(f)
                                                    Catch ex As Exception
                                                        Messages.Add("EXCEPTION in dialog handler: " & ex.ToString())
                                                        Console.WriteLine(Messages.Last())
                                                        f.Dispose() ' ends it even where its Closing refuses
                                                    End Try
                                                End Sub))
            End If
        Next
    End Sub
End Module
