Imports System.IO
Imports System.Reflection
Imports Xunit
Imports Handheld = CalsaVex.Main

''' <summary>CalsaVex's other screens, behind the licence check (fixture and helpers in CalsaVexTests.vb).</summary>
Partial Public Class CalsaVexTests
    Private Const Instance = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Taps the on-screen keyboard at x, y as a finger does: MouseDown, then Click.</summary>
    Private Shared Sub Tap(keyboard As Form, x As Integer, y As Integer)
        GetType(Control).GetMethod("OnMouseDown", Instance).Invoke(keyboard, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
        GetType(Control).GetMethod("OnClick", Instance).Invoke(keyboard, {EventArgs.Empty})
    End Sub

    ''' <summary>The form's control of that name, for those its designer keeps Protected.</summary>
    Private Shared Function Find(form As Form, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>Runs then once condition holds on the UI thread (the keys typed have arrived).</summary>
    Private Shared Sub WhenUI(condition As Func(Of Boolean), [then] As Action)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   If Not condition() Then Return
                                   timer.Stop()
                                   [then]()
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub Flag_TypedOnTheKeyboardGoesToTheAuditTrail_RepeatRepeatsIt()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim typed = ""
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.AddFlag Then
                                   Dim flag = DirectCast(dialog, CalsaVex.AddFlag)
                                   If flag.RepeatButton.Visible Then
                                       UI.Click(flag.RepeatButton)
                                   Else
                                       UI.Click(flag.FlagButton)
                                       typed = flag.F_Name.Text
                                   End If
                                   UI.Click(flag.AddButton)
                               Else
                                   ' B, Shift, e, space, 1 (rows from y 30, columns 30 wide), then Enter
                                   Dim keyboard = DirectCast(dialog, CalsaVex.Keyboard)
                                   Tap(keyboard, 50, 100)
                                   UI.Click(Find(keyboard, "ShiftButton"))
                                   Tap(keyboard, 140, 100)
                                   Tap(keyboard, 20, 215)
                                   Tap(keyboard, 20, 40)
                                   WhenUI(Function() Find(keyboard, "KBTextBox").Text = "Be 1", Sub() Tap(keyboard, 170, 215))
                               End If
                           End Sub

        UI.Click(main.UserFlagButton)
        UI.Click(main.UserFlagButton)

        Assert.Equal("Be 1", typed)
        Assert.Matches("Comment    Be 1[\s\S]*Comment    Be 1", File.ReadAllText(Outlet & "\hh_audit.txt"))
    End Sub
End Class
