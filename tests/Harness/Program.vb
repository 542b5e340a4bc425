''' <summary>
''' Runs the program named by HARNESS_PROGRAM in this process, so that its command line is this
''' one's: "mono Harness.exe send a b ..." is "StockManager send a b ...". Message boxes are answered
''' from HARNESS_ANSWERS (Yes,No,OK,...) and printed as "MSGBOX: text". When the program has not
''' ended after HARNESS_SECONDS, the text of its open forms' controls is printed and it exits with 3.
''' HARNESS_CLICKS (names of controls, comma-separated; "," for none) are clicked in turn on its
''' window once it is shown; then the same is printed and it exits with 3, unless the program has ended.
''' The program runs in an application domain of its own, as the entry assembly, so that its settings
''' come from its own config.
''' </summary>
Module Program
    <STAThread>
    Function Main() As Integer
        Dim path = Environment.GetEnvironmentVariable("HARNESS_PROGRAM")
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = path & ".config"}
        Dim domain = AppDomain.CreateDomain("program", Nothing, setup)
        domain.SetData("path", path)
        domain.DoCallBack(AddressOf RunProgram)
        Return 0
    End Function

    Private Sub RunProgram()
        For Each answer In (If(Environment.GetEnvironmentVariable("HARNESS_ANSWERS"), "")).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            Answers.Enqueue(CType([Enum].Parse(GetType(DialogResult), answer), DialogResult))
        Next
        OnMessage = Sub(text) Console.WriteLine("MSGBOX: " & text.Replace(vbCr, "").Replace(vbLf, "|"))
        StartAnswering()
        limit = New Timer With {.Interval = CInt(Val(If(Environment.GetEnvironmentVariable("HARNESS_SECONDS"), "20")) * 1000)}
        AddHandler limit.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       Print(f)
                                   Next
                                   Console.Out.Flush()
                                   Environment.Exit(3)
                               End Sub
        limit.Start()
        For Each name In (If(Environment.GetEnvironmentVariable("HARNESS_CLICKS"), "")).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            clicks.Enqueue(name)
        Next
        If Environment.GetEnvironmentVariable("HARNESS_CLICKS") IsNot Nothing Then
            AddHandler clicker.Tick, AddressOf ClickNext
            clicker.Start()
        End If
        AppDomain.CurrentDomain.ExecuteAssembly(CStr(AppDomain.CurrentDomain.GetData("path")), Environment.GetCommandLineArgs().Skip(1).ToArray())
        Console.WriteLine("ENDED")
    End Sub

    Private limit As Timer
    Private ReadOnly clicker As New Timer With {.Interval = 1500}
    Private ReadOnly clicks As New Queue(Of String)

    Private Sub ClickNext(sender As Object, e As EventArgs)
        Dim window = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso Not f.Modal)
        If window Is Nothing Then Exit Sub
        clicker.Stop()
        If clicks.Count = 0 Then
            limit.Interval = 1
            Exit Sub
        End If
        Dim target = window.Controls.Find(clicks.Dequeue(), True)(0)
        Console.WriteLine("CLICK " & target.Name)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
        clicker.Start()
    End Sub

    Private Sub Print(c As Control)
        If c.Text <> "" Then Console.WriteLine("TEXT " & c.Name & ": " & c.Text.Replace(vbCr, "").Replace(vbLf, "|") & If(c.Enabled, "", " [disabled]") & If(c.Visible, "", " [hidden]"))
        For Each child As Control In c.Controls
            Print(child)
        Next
    End Sub
End Module
