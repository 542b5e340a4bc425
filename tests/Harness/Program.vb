''' <summary>
''' Runs the program named by HARNESS_PROGRAM in this process, so that its command line is this
''' one's: "mono Harness.exe send a b ..." is "StockManager send a b ...". Message boxes are answered
''' from HARNESS_ANSWERS (Yes,No,OK,...) and printed as "MSGBOX: text". When the program has not
''' ended after HARNESS_SECONDS, the text of its open forms' controls is printed and it exits with 3.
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
        Dim limit As New Timer With {.Interval = CInt(Val(If(Environment.GetEnvironmentVariable("HARNESS_SECONDS"), "20")) * 1000)}
        AddHandler limit.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       Print(f)
                                   Next
                                   Console.Out.Flush()
                                   Environment.Exit(3)
                               End Sub
        limit.Start()
        AppDomain.CurrentDomain.ExecuteAssembly(CStr(AppDomain.CurrentDomain.GetData("path")), Environment.GetCommandLineArgs().Skip(1).ToArray())
        Console.WriteLine("ENDED")
    End Sub

    Private Sub Print(c As Control)
        If c.Text <> "" Then Console.WriteLine("TEXT " & c.Name & ": " & c.Text.Replace(vbCr, "").Replace(vbLf, "|"))
        For Each child As Control In c.Controls
            Print(child)
        Next
    End Sub
End Module
