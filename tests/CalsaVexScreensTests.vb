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

    ''' <summary>Presses key in the form's box through the form's own KeyDown handler for it.</summary>
    Private Shared Sub Press(form As Form, box As Control, key As Keys)
        form.GetType().GetMethod(box.Name & "_KeyDown", Instance).Invoke(form, {box, New KeyEventArgs(key)})
    End Sub

    ''' <summary>Enters the typed first digit (or items, when none was typed) in ItemsUnits.</summary>
    Private Shared Sub EnterItems(dialog As Form, Optional items As String = "1")
        Dim entry = DirectCast(dialog, CalsaVex.ItemsUnits)
        If entry.Items.Text = "" Then entry.Items.Text = items
        entry.Process_Items()
    End Sub

    <Fact>
    Public Sub Search_FromMainByCodePrefix_CountsInPlaceAndPicksARowToCount()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim shown As New List(Of String)
        Dialogs.OnDialog = Sub(dialog)
                               Dim search = TryCast(dialog, CalsaVex.Search)
                               If search Is Nothing Then EnterItems(dialog) : Return
                               shown.Add(search.Text & ": " & String.Join(", ", search.Search_List.Items.Cast(Of String)))
                               Press(search, search.Search_List, Keys.D2)
                               Press(search, search.Search_List, Keys.Enter)
                           End Sub

        UI.Run(Sub()
                   main.ProductCode.Text = "la"
                   Press(main, main.ProductCode, Keys.F1)
               End Sub)

        Assert.Equal({"Search 1-C-L: LAG01 Lager(Bottle)"}, shown)
        ' 2 counted in the list, 1 more once picked
        Assert.Contains("""LAG01"",3,0", File.ReadAllText(Outlet & "\hh_count1.txt"))
    End Sub

    <Fact>
    Public Sub Search_FromTheKeyboard_SortsAndFilters()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        UI.Run(Sub() CalsaVex.Publics.Products(2).Live = False)
        Dim shown As New List(Of String)
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.Keyboard Then
                                   UI.Click(Find(dialog, "DescButton"))
                                   Return
                               End If
                               Dim search = DirectCast(dialog, CalsaVex.Search)
                               Dim look = Sub() shown.Add(search.Text & ": " & String.Join(", ", search.Search_List.Items.Cast(Of String)))
                               look()
                               UI.Click(search.FilterLiveButton) : look()
                               UI.Click(search.SortBinButton) : look()
                               search.Search_List.SelectedIndex = 1
                               UI.Click(search.FilterSectionButton) : look()
                               UI.Click(search.SortCodeButton) : look()
                               search.Close()
                           End Sub

        UI.Click(main.SearchButton)

        Assert.Equal({"Search 1-D-L: Lager(Bottle)",
                      "Search 2-D-A: Lager(Bottle), Red wine(Bottle)",
                      "Search 2-B-A: B1 Lager(Bottle), B2 Red wine(Bottle)",
                      "Search 1-B-A-S2: B2 Red wine(Bottle)",
                      "Search 1-C-A-S2: WIN01 Red wine(Bottle)"}, shown)
    End Sub

    ''' <summary>The count order of the outlet's first bar: Cellar (location 1) counted the wine, then the lager.</summary>
    Private Shared Sub WriteCountOrder()
        File.WriteAllLines(Outlet & "\hh_count_order1.txt", {"""WIN01"",1,1,4,0", """LAG01"",1,2,2,500", """LAG01"",2,1,9,0"})
    End Sub

    <Fact>
    Public Sub CountOrder_ListsTheLocationsLastCountOrder_EditsInPlaceAndPicks()
        WriteCountOrder()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim shown As New List(Of String)
        Dim edited = ""
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.Keyboard Then
                                   UI.Click(Find(dialog, "CountOrderButton"))
                               ElseIf TypeOf dialog Is CalsaVex.CountOrder Then
                                   Dim order = DirectCast(dialog, CalsaVex.CountOrder)
                                   Dim look = Sub() shown.Add(order.Text & ": " & String.Join(", ", order.Product_List.Items.Cast(Of String)))
                                   look()
                                   UI.Click(order.SortCodeButton) : look()
                                   Press(order, order.Product_List, Keys.F2)
                                   Press(order, order.Product_List, Keys.Enter)
                               Else
                                   If edited = "" Then edited = DirectCast(dialog, CalsaVex.ItemsUnits).Items.Text
                                   EnterItems(dialog)
                               End If
                           End Sub

        UI.Click(main.SearchButton)

        Assert.Equal({"Cellar 2-CO: Red wine(Bottle), Lager(Bottle)", "Cellar 2-C: LAG01 Lager(Bottle), WIN01 Red wine(Bottle)"}, shown)
        Assert.Equal("2.5", edited)
        Dim counts = File.ReadAllText(Outlet & "\hh_count1.txt")
        Assert.Contains("""LAG01"",2,500", counts)
        Assert.Contains("""WIN01"",1,0", counts)
    End Sub

    <Fact>
    Public Sub PreviousCount_ApplyAddsTheLastCountsOnce_ASecondApplyWarns()
        WriteCountOrder()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim rows As String() = Nothing
        Dialogs.OnDialog = Sub(dialog)
                               Dim previous = DirectCast(dialog, CalsaVex.PreviousCount)
                               rows = previous.Count_List.Items.Cast(Of String).ToArray()
                               UI.Click(previous.ApplyButton)
                               ' refused, Apply leaves the list open
                               If previous.Visible Then previous.Close()
                           End Sub
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        Dialogs.Answers.Enqueue(DialogResult.OK)
        Dialogs.Answers.Enqueue(DialogResult.No)
        UI.Run(Sub()
                   CalsaVex.CountOrderFile.read_Count_Order_File()
                   Call New CalsaVex.PreviousCount().ShowDialog()
                   Call New CalsaVex.PreviousCount().ShowDialog()
               End Sub)

        Assert.Equal({"Red wine (Bottle)", "  4", "Lager (Bottle)", "  2.500"}, rows)
        Assert.StartsWith("This will apply", Dialogs.Messages(0))
        Assert.StartsWith("You have already applied", Dialogs.Messages(2))
        Dim counts = File.ReadAllText(Outlet & "\hh_count1.txt")
        Assert.Contains("""LAG01"",2,500", counts)
        Assert.Contains("""WIN01"",4,0", counts)
    End Sub
End Class
