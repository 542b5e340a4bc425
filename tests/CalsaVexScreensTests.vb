Imports System.IO
Imports System.Reflection
Imports Xunit
Imports Handheld = CalsaVex.Main

''' <summary>CalsaVex's other screens, behind the licence check (fixture and helpers in CalsaVexTests.vb).</summary>
Partial Public Class CalsaVexTests
    Private Const Instance = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Taps the on-screen keyboard at x, y as a finger does: MouseDown, then Click, on the key (a label) there.</summary>
    Private Shared Sub Tap(keyboard As Form, x As Integer, y As Integer)
        Dim key = keyboard.GetChildAtPoint(New Drawing.Point(x, y))
        GetType(Control).GetMethod("OnMouseDown", Instance).Invoke(key, {New MouseEventArgs(MouseButtons.Left, 1, x - key.Left, y - key.Top, 0)})
        GetType(Control).GetMethod("OnClick", Instance).Invoke(key, {EventArgs.Empty})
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

    <Fact>
    Public Sub Search_TappedOnTheKeyboard_FindsTheDescriptionsHoldingIt()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim shown = ""
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.Keyboard Then
                                   ' W, I, then D
                                   Tap(dialog, 40, 185)
                                   Tap(dialog, 40, 125)
                                   UI.Click(Find(dialog, "DescButton"))
                                   Return
                               End If
                               Dim search = DirectCast(dialog, CalsaVex.Search)
                               shown = search.Text & ": " & String.Join(", ", search.Search_List.Items.Cast(Of String))
                               search.Close()
                           End Sub

        UI.Click(main.SearchButton)

        Assert.Equal("Search 1-D-L: Red wine(Bottle)", shown)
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

    ''' <summary>Opens Previous Count times over from the Count Order screen, as the user does (Search, CO, then its button).</summary>
    Private Sub OnPreviousCount(handle As Action(Of CalsaVex.PreviousCount), Optional times As Integer = 1)
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.Keyboard Then
                                   UI.Click(Find(dialog, "CountOrderButton"))
                               ElseIf TypeOf dialog Is CalsaVex.CountOrder Then
                                   For i = 1 To times
                                       UI.Click(DirectCast(dialog, CalsaVex.CountOrder).PreviousCountButton)
                                   Next
                                   dialog.Close()
                               Else
                                   handle(DirectCast(dialog, CalsaVex.PreviousCount))
                               End If
                           End Sub
        UI.Click(main.SearchButton)
    End Sub

    <Fact>
    Public Sub PreviousCount_ApplyAddsTheLastCountsOnce_ASecondApplyWarns()
        WriteCountOrder()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim rows As String() = Nothing
        Dim selected = -1
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        Dialogs.Answers.Enqueue(DialogResult.OK)
        Dialogs.Answers.Enqueue(DialogResult.No)

        OnPreviousCount(Sub(previous)
                            rows = previous.Count_List.Items.Cast(Of String).ToArray()
                            selected = previous.Count_List.SelectedIndex
                            UI.Click(previous.ApplyButton)
                            ' refused, Apply leaves the list open
                            If previous.Visible Then previous.Close()
                        End Sub, times:=2)

        Assert.Equal({"Red wine (Bottle)", "  4", "Lager (Bottle)", "  2.500"}, rows)
        Assert.Equal(3, selected)
        Assert.StartsWith("This will apply", Dialogs.Messages(0))
        Assert.StartsWith("You have already applied", Dialogs.Messages(2))
        Dim counts = File.ReadAllText(Outlet & "\hh_count1.txt")
        Assert.Contains("""LAG01"",2,500", counts)
        Assert.Contains("""WIN01"",4,0", counts)
    End Sub

    <Fact>
    Public Sub Locations_ChangeToAnother_ThenEditAnUncountedOne()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne()
        Dim lists As New List(Of String)
        Dim editable As New List(Of Boolean)
        Dim names As New Queue(Of String)({"Cellar", "Back Shelf"})
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.EditLocation Then
                                   Dim edit = DirectCast(dialog, CalsaVex.EditLocation)
                                   Do While names.Count > 0 AndAlso Not edit.IsDisposed
                                       edit.L_Name.Text = names.Dequeue()
                                       UI.Click(edit.AddButton)
                                   Loop
                                   Return
                               End If
                               Dim locations = DirectCast(dialog, CalsaVex.Locations)
                               lists.Add(String.Join(", ", locations.LocList.Items.Cast(Of String)))
                               If lists.Count = 1 Then
                                   locations.LocList.SelectedIndex = 1
                                   UI.Click(locations.ChangeButton)
                               Else
                                   locations.LocList.SelectedIndex = 0
                                   editable.Add(locations.AddButton.Enabled)
                                   locations.LocList.SelectedIndex = 1
                                   editable.Add(locations.AddButton.Enabled)
                                   UI.Click(locations.AddButton)
                                   lists.Add(String.Join(", ", locations.LocList.Items.Cast(Of String)))
                                   locations.Close()
                               End If
                           End Sub

        UI.Click(main.LocationsButton)
        UI.Click(main.LocationsButton)

        Assert.Equal({"1   * Cellar **, 2      Shelf", "1      Cellar **, 2   * Shelf", "1      Cellar **, 2   * Back Shelf"}, lists)
        Assert.Equal({False, True}, editable)
        Assert.Equal({"Do you really want to change to" & vbCrLf & "Shelf ?", "Duplicate location names are not allowed in the same bar", "Location updated"}, Dialogs.Messages)
        Assert.Equal("Back Shelf", CalsaVex.Publics.Location_Name)
        Assert.Contains("""Back Shelf""", File.ReadAllText(Outlet & "\hh_config.txt"))
        Assert.Contains("""CHGLOC"", 1, 2, ""Back Shelf""", File.ReadAllText(Outlet & "\hh_change.txt"))
        Assert.Matches("Change Loc - 2 - Shelf[\s\S]*Edit location - 2 - Back Shelf", File.ReadAllText(Outlet & "\hh_audit.txt"))
        Assert.Contains("Back Shelf", File.ReadAllText("\backup\liquor\out1\hh_config.txt"))
    End Sub

    <Fact>
    Public Sub Bars_ChangeBar_ReloadsItsProductsAndCountsAndNamesItsLocation()
        Dim config = File.ReadAllLines(Outlet & "\hh_config.txt")
        File.WriteAllLines(Outlet & "\hh_config.txt", {config(0).Replace(""",""1"",1,", """,""1"",2,"), """Lounge"",1", """Lounge Floor""", """Bar"",2", """Cellar""", """Shelf"""})
        ' another bar's products: code, opening and transfer items and units, price, live
        File.WriteAllLines(Outlet & "\HH_Products0.TXT", {"""listcat"",""Lounge"",2,0,0,0,0,0", """LAG01"",0,0,0,0,4,True", """WIN01"",0,0,0,0,22,False"})
        File.WriteAllText(Outlet & "\hh_count0.txt", """LAG01"",7,0" & vbCrLf)
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne()
        Dim rows As String() = Nothing
        Dialogs.OnDialog = Sub(dialog)
                               Dim bars = DirectCast(dialog, CalsaVex.BarsForm)
                               rows = bars.BarList.Items.Cast(Of String).ToArray()
                               bars.BarList.SelectedIndex = 0
                               UI.Click(bars.ChangeButton)
                               If bars.Visible Then bars.Close()
                           End Sub
        Dialogs.OnMessage = Sub(text) Dialogs.Answers.Enqueue(DialogResult.Yes)

        UI.Click(main.BarsButton)

        Assert.Equal({"0    Lounge", "1 * Bar"}, rows)
        Assert.Equal(0, CalsaVex.Publics.Bar_ID)
        Assert.Equal(22, CalsaVex.Publics.Products(2).SellingPrice)
        Assert.Equal(7, CalsaVex.Publics.Products(1).CloseItems)
        Assert.Equal("Lounge Floor", CalsaVex.Publics.Location_Name)
        Assert.Matches("Change Bar - 0 - Lounge - .*\r?\nChange Loc - 1 - Lounge Floor - ", File.ReadAllText(Outlet & "\hh_audit.txt"))
    End Sub

    <Fact>
    Public Sub UncountedAndCounted_ListTheProductsWithTheirCounts()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne("2.5")
        Dim shown As New List(Of String)
        Dialogs.OnDialog = Sub(dialog)
                               Dim list = DirectCast(dialog, CalsaVex.Uncounted)
                               shown.Add(list.Text & ": " & String.Join(", ", list.Product_List.Items.Cast(Of String)))
                               UI.Click(list.SortDescButton)
                               shown.Add(list.Text & ": " & String.Join(", ", list.Product_List.Items.Cast(Of String)))
                               UI.Click(list.DetailsButton)
                               list.Close()
                           End Sub

        UI.Click(main.UncountedButton)
        UI.Click(main.CountedButton)

        Assert.Equal({"Uncounted Products 1-C-L: WIN01 Red wine(Bottle)", "Uncounted Products 1-D-L: Red wine(Bottle)",
                      "Counted Products 1-C-L: LAG01 Lager(Bottle) 2.50", "Counted Products 1-D-L: Lager(Bottle) 2.50"}, shown)
        Assert.Equal({"WIN01" & vbCrLf & "Red wine", "LAG01" & vbCrLf & "Lager" & vbCrLf & "2.500"}, Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub AuditTrail_ListsTheTrail_DetailsAndAProductsCounts()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne("2")
        CountOne("3")
        Dim rows As String() = Nothing
        Dialogs.OnDialog = Sub(dialog)
                               Dim trail = DirectCast(dialog, CalsaVex.AuditTrail)
                               rows = trail.Audit_Trail_List.Items.Cast(Of String).ToArray()
                               UI.Click(trail.DetailsButton)
                               UI.Click(trail.CountButton)
                               trail.Close()
                           End Sub

        UI.Click(main.AuditTrailButton)

        Assert.Equal(File.ReadAllLines(Outlet & "\hh_audit.txt"), rows)
        Assert.Equal("  Lager_3_Bottle_LAG01", rows.Last())
        ' code, description, size, then the count selected, or all the counts of its product
        Assert.Equal({"Count" & vbCrLf & "LAG01" & vbCrLf & "Lager" & vbCrLf & "Bottle" & vbCrLf & "3",
                      "LAG01" & vbCrLf & "Lager" & vbCrLf & "Bottle" & vbCrLf & "2, 3"}, Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub ChangeBarcode_AScanFillsTheFocusedBox_RefusesDuplicates_RewritesOnlyThatProduct()
        ' a longer code that begins with the lager's
        File.AppendAllText(Outlet & "\HH_Products1.TXT", "LAG011,""Lager keg"",""B3"",0,1,1,""Keg"",1,1,0,1,0,0,0,90,True,5099999999990,1,0,1,0,1,0,1,0,1,0,1,0,0,0,1" & vbCrLf)
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne()
        Dim shown = ""
        Dialogs.OnDialog = Sub(dialog)
                               Dim change = DirectCast(dialog, CalsaVex.ChangeBarcode)
                               shown = String.Join(" ", change.Barcode1.Text, change.Factor1.Text, change.Barcode2.Text, change.Factor2.Text, change.Barcode3.Text)
                               change.Barcode3.Focus()
                               WhenUI(Function() change.Barcode3.Focused,
                                      Sub()
                                          main.LaserMain.Scan("5011111111110")
                                          main.LaserMain.Scan("5012345678917")
                                          change.Factor3.Text = "2"
                                          change.Barcode2.Text = change.Barcode3.Text
                                          UI.Click(change.ChangeButton)
                                          UI.Click(change.Clear2)
                                          UI.Click(change.ChangeButton)
                                      End Sub)
                           End Sub

        UI.Click(main.BarcodeButton)

        Assert.Equal("5012345678900 1.00 5012345678917 1.50 0", shown)
        Assert.Equal({"This barcode is already assigned to a product", "Duplicate barcodes not allowed", "Change the barcodes?" & vbCrLf & vbCrLf & "Are you sure?", "Barcodes Changed"}, Dialogs.Messages)
        Dim products = File.ReadAllLines(Outlet & "\HH_Products1.TXT")
        Assert.Contains(",5012345678900,1,0,1,5011111111110,2,", products.Single(Function(l) l.StartsWith("LAG01,")))
        Assert.Contains(",5099999999990,1,0,1,", products.Single(Function(l) l.StartsWith("LAG011,")))
        Assert.Contains("ADDBCODE,LAG01,5012345678900,1,0,1,5011111111110,2,", File.ReadAllText(Outlet & "\hh_change.txt"))
        Assert.Contains(",5011111111110,2,", File.ReadAllText("\backup\liquor\out1\HH_Products1.TXT"))
    End Sub

    <Fact>
    Public Sub ChangeSellingPrice_LogsAndRewritesThePrice_ThenAComment()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim wine = CalsaVex.Publics.Products(2)
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.ItemsUnits Then EnterItems(dialog) : Return
                               Dim price = DirectCast(dialog, CalsaVex.ChangeSellingPrice)
                               price.NewSP.Text = "a"
                               UI.Click(price.ChangeButton)
                               price.NewSP.Text = "24.5"
                               UI.Click(price.ChangeButton)
                               UI.Click(price.AddCommentButton)
                           End Sub
        Enter(main.ProductCode, "WIN01")

        UI.Click(main.SellPriceButton)

        Assert.Equal({"The selling price must be a number", "Change the selling price from " & vbCrLf & vbCrLf & "20.00   to   24.50" & vbCrLf & vbCrLf & "Are you sure?", "Selling Price Changed"}, Dialogs.Messages)
        Assert.Contains("CHGSP,WIN01,1,24.50", File.ReadAllText(Outlet & "\hh_change.txt"))
        Assert.Matches("Change SP - Red wine \(Bottle\) 24.50\r?\nComment   Price Change Red wine 24.50", File.ReadAllText(Outlet & "\hh_audit.txt"))
        Assert.Contains(",24.50,", File.ReadAllLines(Outlet & "\HH_Products1.TXT").Single(Function(l) l.StartsWith("WIN01,")))

        ' A price of a thousand or more keeps the record's commas its own.
        Dialogs.OnDialog = Sub(dialog)
                               Dim price = DirectCast(dialog, CalsaVex.ChangeSellingPrice)
                               price.NewSP.Text = "1250"
                               UI.Click(price.ChangeButton)
                               UI.Click(price.CloseButton)
                           End Sub
        UI.Click(main.SellPriceButton)
        Assert.Contains("CHGSP,WIN01,1,1250.00", File.ReadAllLines(Outlet & "\hh_change.txt"))
        Assert.Contains(",0,1250.00,", File.ReadAllLines(Outlet & "\HH_Products1.TXT").Single(Function(l) l.StartsWith("WIN01,")))
    End Sub

    <Fact>
    Public Sub Security_ShowsTheLicensee_ClosedByOKEnterOrEscape()
        Dim shown As New List(Of String)
        UI.Run(Sub() CalsaVex.Publics.customername = "The Grand Hotel")
        For Each close In {"OK", "Enter", "Escape"}
            Dim way = close
            Dialogs.OnDialog = Sub(dialog)
                                   Dim security = DirectCast(dialog, CalsaVex.Security)
                                   shown.Add(security.Licensed.Text & " " & security.Customer.Text)
                                   Select Case way
                                       Case "OK" : UI.Click(security.OKButton)
                                       Case "Enter" : Press(security, security.OKButton, Keys.Enter)
                                       Case Else : security.GetType().GetMethod("Security_KeyDown", Instance).Invoke(security, {security, New KeyEventArgs(Keys.Escape)})
                                   End Select
                               End Sub
            UI.Run(Sub() Call New CalsaVex.Security().ShowDialog())
        Next

        Assert.Equal(Enumerable.Repeat("This copy licensed to : The Grand Hotel", 3), shown)
    End Sub

    ''' <summary>The outlet's sections and subsections, and a cider last in beer's second subsection.</summary>
    Private Shared Sub WriteSections()
        File.WriteAllLines(Outlet & "\HH_Sections.TXT", {"""1 "",""Beer """, """2 "",""Wine """})
        File.WriteAllLines(Outlet & "\HH_Subsections.TXT", {"""1 "",""General """, """2 "",""Cider """})
        Dim products = File.ReadAllLines(Outlet & "\HH_Products1.TXT").ToList()
        products(0) = products(0).Replace(""",2,", """,3,")
        products.Add("CID01,""Apple cider"",""B4"",0,1,2,""Bottle"",1,1,0,0,0,0,0,4,True,0,1,0,1,0,1,0,1,0,1,0,1,0,0,0,1")
        File.WriteAllLines(Outlet & "\HH_Products1.TXT", products)
    End Sub

    <Fact>
    Public Sub AddProduct_SuggestsACode_RefusesAUsedOne_AddsWithItsCount()
        WriteSections()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim suggested As New List(Of String)
        Dialogs.OnDialog = Sub(dialog)
                               Dim add = DirectCast(dialog, CalsaVex.AddProduct)
                               suggested.Add(add.P_Code.Text)
                               add.SubsectionComboBox.SelectedIndex = 1
                               suggested.Add(add.P_Code.Text)
                               add.P_Code.Text = "lag01"
                               add.P_Desc.Text = "Pear cider"
                               add.P_SizeDesc.Text = "Bottle"
                               add.P_SellingPrice.Text = "4.5"
                               add.Items.Text = "3"
                               ' an Esc that moved back a box does not let the mouse's Add skip the checks
                               add.GetType().GetMethod("AddProduct_KeyDown", Instance).Invoke(add, {add, New KeyEventArgs(Keys.Escape)})
                               Press(add, add.P_Desc, Keys.Escape)
                               UI.Click(add.AddButton)
                               add.P_Code.Text = "CID02"
                               UI.Click(add.AddButton)
                               add.Close()
                           End Sub

        UI.Click(main.AddProductButton)

        ' beer's codes share no beginning; its cider subsection's do
        Assert.Equal({"", "CID00"}, suggested)
        Assert.Equal({"Product code LAG01 is already used", "Click ""OK"" to add a comment to the audit trail, or ""X"" to continue"}, Dialogs.Messages)
        Assert.StartsWith("CID02,""Pear cider"",", File.ReadAllLines(Outlet & "\HH_Products1.TXT").Last())
        Assert.Contains("ADDPRO", File.ReadAllText(Outlet & "\hh_change.txt"))
        Assert.Matches("Add product - CID02 Pear cider\(Bottle\)\r?\n  Pear cider_3_Bottle_CID02\r?\nComment   Add Product CID02", File.ReadAllText(Outlet & "\hh_audit.txt"))
        Assert.Contains("""CID02"",3,0", File.ReadAllText(Outlet & "\hh_count1.txt"))
        Assert.Contains("CID02", File.ReadAllText("\backup\liquor\out1\HH_Products1.TXT"))
    End Sub

    <Fact>
    Public Sub AddProduct_TakesASectionChosenWithTheKeys()
        WriteSections()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dialogs.OnDialog = Sub(dialog)
                               Dim add = DirectCast(dialog, CalsaVex.AddProduct)
                               ' Down, Down, Enter, typed in the box
                               add.SectionComboBox.Focus()
                               SendKeys.SendWait("{DOWN}{DOWN}{ENTER}")
                               add.P_Code.Text = "WIN02"
                               add.P_Desc.Text = "Rose"
                               add.P_SizeDesc.Text = "Bottle"
                               add.P_SellingPrice.Text = "9"
                               add.Items.Text = "1"
                               UI.Click(add.AddButton)
                               add.Close()
                           End Sub

        UI.Click(main.AddProductButton)

        Assert.StartsWith("WIN02,""Rose"","""",0,2,1,", File.ReadAllLines(Outlet & "\HH_Products1.TXT").Last())
    End Sub

    ''' <summary>A second outlet, Zed Bar: an ale with the lager's barcode, a wine of the same code, and a stout.</summary>
    Private Shared Sub WriteSecondOutlet()
        Directory.CreateDirectory("\liquor\out2")
        File.WriteAllText("\liquor\out2\hh_config.txt", File.ReadAllText(Outlet & "\hh_config.txt").Replace("""Main Bar"",""1""", """Zed Bar"",""2"""))
        File.WriteAllLines("\liquor\out2\HH_Products1.TXT", {
            """listcat"",""Bar"",3,0,0,0,0,0",
            "ALE01,""Pale ale"",""C1"",0,1,1,""Bottle"",1,1,0,0,0,0,0,3,True,5012345678900,1,0,1,0,1,0,1,0,1,0,1,0,0,0,1",
            "WIN01,""Red wine"",""C2"",2020,2,1,""Bottle"",1,1,0,0,0,0,0,21,True,0,1,0,1,0,1,0,1,0,1,0,1,0,0,0,1",
            "STO01,""Stout"",""C3"",0,1,1,""Can"",1,1,0,0,0,0,0,4.2,True,5000000000031,1,0,1,0,1,0,1,0,1,0,1,300,800,0,2"})
    End Sub

    <Fact>
    Public Sub ImportProduct_FromAnotherOutlet_RefusesClashes_FillsTheFieldsAndAdds()
        WriteSections()
        WriteSecondOutlet()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim outlets As String() = Nothing
        Dim products As String() = Nothing
        Dim filled = ""
        Dialogs.OnDialog = Sub(dialog)
                               Select Case dialog.GetType().Name
                                   Case "AddProduct"
                                       Dim add = DirectCast(dialog, CalsaVex.AddProduct)
                                       UI.Click(add.ImportButton)
                                       filled = String.Join(" ", add.P_Code.Text, add.P_Desc.Text, add.P_SizeDesc.Text, add.SectionComboBox.Text, add.P_SellingPrice.Text)
                                       UI.Click(add.AddButton)
                                       add.Close()
                                   Case "ImportProduct_OutletList"
                                       Dim list = DirectCast(dialog, CalsaVex.ImportProduct_OutletList)
                                       outlets = list.OutletsCB.Items.Cast(Of String).ToArray()
                                       list.OutletsCB.SelectedIndex = 0
                                       UI.Click(list.SearchButton)
                                   Case "Keyboard"
                                       UI.Click(Find(dialog, "DescButton"))
                                   Case Else
                                       Dim list = DirectCast(dialog, CalsaVex.ImportProduct_ProductList)
                                       products = list.Search_List.Items.Cast(Of String).ToArray()
                                       For Each name In {"Pale ale", "Red wine", "Stout"}
                                           list.Search_List.SelectedIndex = Array.FindIndex(products, Function(row) row.StartsWith(name))
                                           UI.Click(list.ImportButton)
                                       Next
                               End Select
                           End Sub
        Dialogs.Answers.Enqueue(DialogResult.OK)
        Dialogs.Answers.Enqueue(DialogResult.No)

        UI.Click(main.AddProductButton)

        Assert.Equal({"2 Zed Bar"}, outlets)
        Assert.Equal({"Pale ale(Bottle)", "Red wine(Bottle)", "Stout(Can)"}, products)
        Assert.Equal("STO01 Stout Can 1 Beer 4.2", filled)
        Assert.StartsWith("Product" & vbCrLf & "ALE01 Pale ale" & vbCrLf & "has barcode(s) already assigned to" & vbCrLf & "LAG01 Lager", Dialogs.Messages(0))
        Assert.StartsWith("A product with code WIN01 already exists in this outlet.", Dialogs.Messages(1))
        Dim changes = File.ReadAllText(Outlet & "\hh_change.txt")
        Assert.Contains("ADDPRO", changes)
        Assert.Contains("ADDBCODE,STO01,5000000000031,1,", changes)
        Assert.Contains("CHGWT,STO01,300,800,0", changes)
        Assert.StartsWith("STO01,""Stout"",", File.ReadAllLines(Outlet & "\HH_Products1.TXT").Last())
    End Sub

    ''' <summary>Types factor in the TextInput box and presses Enter.</summary>
    Private Shared Sub EnterFactor(dialog As Form, factor As String)
        Dim input = DirectCast(dialog, CalsaVex.TextInput)
        input.InputText.Text = factor
        input.GetType().GetMethod("Items_KeyDown", Instance).Invoke(input, {input.InputText, New KeyEventArgs(Keys.Enter)})
    End Sub

    <Fact>
    Public Sub UnknownBarcode_AssignedToAProductPickedInSearch_OrToTheLastProduct()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim choice = "AssignRB"
        Dialogs.OnDialog = Sub(dialog)
                               Select Case dialog.GetType().Name
                                   Case "UnknownBarcodeForm"
                                       DirectCast(Find(dialog, choice), RadioButton).Checked = True
                                       UI.Click(Find(dialog, "NextButton"))
                                   Case "Search"
                                       Dim search = DirectCast(dialog, CalsaVex.Search)
                                       search.Search_List.SelectedIndex = 1
                                       UI.Click(search.AssignButton)
                                   Case "TextInput"
                                       EnterFactor(dialog, If(choice = "AssignRB", "2", ""))
                                   Case Else
                                       EnterItems(dialog)
                               End Select
                           End Sub

        UI.Run(Sub() main.LaserMain.Scan("9999999999994"))
        choice = "CurrentProductRB"
        UI.Run(Sub() main.LaserMain.Scan("5012345678900"))
        UI.Run(Sub() main.LaserMain.Scan("9999999999987"))

        Assert.Equal({"Successfully assigned barcode", "Assigned barcode 9999999999987 to Lager Bottle"}, Dialogs.Messages)
        Dim products = File.ReadAllLines(Outlet & "\HH_Products1.TXT")
        Assert.Contains(",5000000000017,6,9999999999994,2,", products.Single(Function(l) l.StartsWith("WIN01,")))
        Assert.Contains(",5012345678917,1.5,9999999999987,1,", products.Single(Function(l) l.StartsWith("LAG01,")))
        Assert.Contains("ADDBCODE,WIN01,5000000000017,6,9999999999994,2,", File.ReadAllText(Outlet & "\hh_change.txt"))
    End Sub

    <Fact>
    Public Sub UnknownBarcode_FoundInOtherOutlets_CopiedToTheSameCodeOrImported()
        WriteSecondOutlet()
        Dim zed = File.ReadAllLines("\liquor\out2\HH_Products1.TXT")
        zed(2) = zed(2).Replace(",True,0,1,", ",True,5000000000048,1,")
        File.WriteAllLines("\liquor\out2\HH_Products1.TXT", zed)
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim choice = "SearchRB"
        Dialogs.OnDialog = Sub(dialog)
                               Select Case dialog.GetType().Name
                                   Case "UnknownBarcodeForm"
                                       DirectCast(Find(dialog, choice), RadioButton).Checked = True
                                       UI.Click(Find(dialog, "NextButton"))
                                   Case "SearchOutletForBarcode"
                                       Dim outlets = DirectCast(Find(dialog, "OutletsCB"), ComboBox)
                                       outlets.SelectedIndex = 0
                                       UI.Click(Find(dialog, "SearchButton"))
                                   Case Else
                                       EnterItems(dialog)
                               End Select
                           End Sub
        Dialogs.OnMessage = Sub(text) Dialogs.Answers.Enqueue(DialogResult.Yes)

        UI.Run(Sub() main.LaserMain.Scan("5000000000048"))
        choice = "SpecifyOutletRB"
        UI.Run(Sub() main.LaserMain.Scan("5000000000031"))

        Assert.Equal("This operation will search all outlets for a matching barcode and may take some time. Continue?", Dialogs.Messages(0))
        Assert.StartsWith("Product Red wine (Bottle) in outlet Zed Bar has this barcode", Dialogs.Messages(1))
        Assert.StartsWith("Assigned barcode to Red wine (Bottle) found in outlet Zed Bar(2)", Dialogs.Messages(2))
        Assert.StartsWith("Import STO01 Stout (Can) from outlet Zed Bar(2)?", Dialogs.Messages(3))
        Dim products = File.ReadAllLines(Outlet & "\HH_Products1.TXT")
        Assert.Contains(",5000000000048,1,", products.Single(Function(l) l.StartsWith("WIN01,")))
        Assert.StartsWith("STO01,""Stout"",""C3"",", products.Last())
    End Sub

    ''' <summary>Opens the Outlets screen from Main with handle as its dialog handler.</summary>
    Private Sub OnOutlets(handle As Action(Of CalsaVex.OutletsForm))
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.OutletsForm Then handle(DirectCast(dialog, CalsaVex.OutletsForm)) Else dialog.Close()
                           End Sub
        UI.Run(Sub() GetType(Handheld).GetMethod("OutletsButton_Click", Instance).Invoke(main, {Nothing, Nothing}))
    End Sub

    Private Shared Function Folders(path As String) As String
        Return If(Directory.Exists(path), String.Join(" ", Directory.GetDirectories(path).Select(Function(d) IO.Path.GetFileName(d)).OrderBy(Function(d) d)), "none")
    End Function

    <Fact>
    Public Sub Outlets_BackupClearAndRemoveAnotherOutlet()
        WriteSecondOutlet()
        BehindTheLicenceCheck()
        SelectOutlet(1)
        CountOne()
        SelectOutlet(0)
        Dim day = Now.AddDays(-7).ToString("dd-MMM-yyyy")
        Dim seen As New List(Of String)
        Dialogs.OnMessage = Sub(text) Dialogs.Answers.Enqueue(DialogResult.Yes)

        OnOutlets(Sub(outlets)
                      outlets.Outlet_List.SelectedIndex = 1
                      UI.Click(outlets.BackupButton)
                      seen.Add(Folders("\backup\liquor\backups\out2"))
                      outlets.Outlet_List.SelectedIndex = 1
                      UI.Click(outlets.ClearButton)
                      seen.Add(Folders("\backup\liquor\backups\out2"))
                      seen.Add(String.Join(" ", Directory.GetFiles("\liquor\out2").Select(Function(f) IO.Path.GetFileName(f)).Where(Function(f) f.Contains("count") OrElse f.Contains("audit"))))
                      outlets.Outlet_List.SelectedIndex = 1
                      UI.Click(outlets.RemoveButton)
                      seen.Add(String.Join(", ", outlets.Outlet_List.Items.Cast(Of String)))
                      outlets.Outlet_List.SelectedIndex = 0
                      UI.Click(outlets.SelectButton)
                  End Sub)

        Assert.Equal({"USER_" & day & "_a", "SYS_" & day & "_a USER_" & day & "_a", "hh_tech_audit.txt"}, seen.Take(3))
        Assert.DoesNotContain("Zed Bar", seen(3))
        Assert.Contains("User backup created", Dialogs.Messages)
        Assert.Contains(Dialogs.Messages, Function(m) m.StartsWith("This will clear the count and audit trail for") AndAlso m.Contains("Zed Bar"))
        Assert.Contains("Are you sure you want to remove ALL data, including backups, for " & vbCrLf & "Zed Bar", Dialogs.Messages)
        Assert.False(Directory.Exists("\liquor\out2"))
        Assert.False(Directory.Exists("\backup\liquor\out2"))
        Assert.False(Directory.Exists("\backup\liquor\backups\out2"))
        Assert.True(File.Exists(Outlet & "\hh_config.txt"))
    End Sub

    <Fact>
    Public Sub Restore_OneOutletFromTheMirror_LeavesTheOthers()
        ' The handheld's programs run from its root, where backup\liquor is \backup\liquor.
        Dim folder = Environment.CurrentDirectory
        Environment.CurrentDirectory = Drive.Linux("C:\")
        WriteSecondOutlet()
        BehindTheLicenceCheck()
        SelectOutlet(1)
        CountOne()
        SelectOutlet(0)
        CountOne()
        UI.Run(Sub() CalsaVex.FileCommon.copy_files_to_backup(1, "U"c, True))
        File.Delete(Outlet & "\hh_count1.txt")
        File.Delete("\liquor\out2\hh_count1.txt")
        Dim listed As String() = Nothing
        Dialogs.OnMessage = Sub(text) Dialogs.Answers.Enqueue(DialogResult.Yes)

        OnOutlets(Sub(outlets)
                      Dialogs.OnDialog = Sub(dialog)
                                             Dim restore = DirectCast(dialog, CalsaVex.Restore)
                                             listed = restore.Outlet_List.Items.Cast(Of String).ToArray()
                                             restore.RestoreAll.Checked = False
                                             restore.Outlet_List.SelectedIndex = 0
                                             UI.Click(restore.RestoreButton)
                                             restore.Close()
                                         End Sub
                      UI.Click(outlets.RestoreButton)
                      outlets.Outlet_List.SelectedIndex = 0
                      UI.Click(outlets.SelectButton)
                  End Sub)
        Environment.CurrentDirectory = folder

        Assert.Equal(2, listed.Length)
        Assert.Contains("Outlet restored", Dialogs.Messages)
        Assert.True(File.Exists(Outlet & "\hh_count1.txt"))
        Assert.False(File.Exists("\liquor\out2\hh_count1.txt"))
        Assert.False(Directory.Exists("\liquor\backups"))
    End Sub

    <Fact>
    Public Sub Backups_RestoreADatedBackupOfAnotherOutlet_CountingGoesOnInTheCurrentOne()
        WriteSecondOutlet()
        BehindTheLicenceCheck()
        SelectOutlet(1)
        CountOne()
        UI.Run(Sub() CalsaVex.FileCommon.copy_files_to_backup(2, "U"c, True))
        SelectOutlet(0)
        File.Delete("\liquor\out2\hh_count1.txt")
        Dim rows As String() = Nothing
        Dialogs.OnMessage = Sub(text) Dialogs.Answers.Enqueue(DialogResult.Yes)

        OnOutlets(Sub(outlets)
                      Dialogs.OnDialog = Sub(dialog)
                                             Dim backups = DirectCast(dialog, CalsaVex.BackupsForm)
                                             rows = backups.Backup_List.Items.Cast(Of Object).Select(Function(r) r.ToString()).ToArray()
                                             backups.Backup_List.SelectedIndex = 1
                                             UI.Click(backups.RestoreButton)
                                         End Sub
                      UI.Click(outlets.NewRestoreButton)
                      outlets.Close()
                  End Sub)
        CountOne("4")

        Assert.Equal({"2 Zed Bar", "   U " & Now.AddDays(-7).ToString("dd-MMM-yyyy") & " a"}, rows)
        Assert.Contains("Backup restored", Dialogs.Messages)
        Assert.True(File.Exists("\liquor\out2\hh_count1.txt"))
        Assert.Contains("Lager_4_", File.ReadAllText(Outlet & "\hh_audit.txt"))
        Assert.DoesNotContain("Lager_4_", File.ReadAllText("\liquor\out2\hh_audit.txt"))
    End Sub

    <Fact>
    Public Sub Backups_OldDaysTidiedOnSelect_RemoveOneThenClearAll()
        Dim folder = Environment.CurrentDirectory
        Environment.CurrentDirectory = Drive.Linux("C:\")
        For Each day In {"01-Jan-2026", "02-Jan-2026", "03-Jan-2026"}
            Directory.CreateDirectory("\backup\liquor\backups\out1\USER_" & day & "_a")
            File.Copy(Outlet & "\hh_config.txt", "\backup\liquor\backups\out1\USER_" & day & "_a\hh_config.txt")
        Next
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim tidied = Folders("\backup\liquor\backups\out1")
        Dim rows As New List(Of String)
        Dialogs.OnMessage = Sub(text) Dialogs.Answers.Enqueue(DialogResult.Yes)

        OnOutlets(Sub(outlets)
                      Dialogs.OnDialog = Sub(dialog)
                                             Dim backups = DirectCast(dialog, CalsaVex.BackupsForm)
                                             backups.Backup_List.SelectedIndex = 1
                                             UI.Click(backups.RemoveButton)
                                             rows.AddRange(backups.Backup_List.Items.Cast(Of Object).Select(Function(r) r.ToString()))
                                             UI.Click(backups.ClearButton)
                                         End Sub
                      UI.Click(outlets.NewRestoreButton)
                      outlets.Close()
                  End Sub)
        Environment.CurrentDirectory = folder

        Assert.Equal("USER_02-Jan-2026_a USER_03-Jan-2026_a", tidied)
        ' the outlet's row and the one backup left
        Assert.Equal("1 Main Bar", rows(0))
        Assert.Matches("^   U 0[23]-Jan-2026 a$", rows.Single(Function(r) r.StartsWith(" ")))
        Assert.Contains("This will clear ALL data from the backup ", Dialogs.Messages.Last())
        Assert.False(Directory.Exists("\backup\liquor\backups"))
    End Sub

    <Fact>
    Public Sub SearchFromTheKeyboard_BySectionSectionDescriptionAndBinWithoutBarcodes()
        WriteSections()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim typed As New Queue(Of String())({({"x", "SecButton"}), ({"2", "SecButton"}), ({"", "SecDescButton"}), ({"", "NoBarcodesButton", "BinButton"})})
        Dim shown As New List(Of String)
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.Keyboard Then
                                   Dim keys = typed.Dequeue()
                                   Find(dialog, "KBTextBox").Text = keys(0)
                                   For Each button In keys.Skip(1)
                                       UI.Click(Find(dialog, button))
                                   Next
                                   If dialog.Visible Then dialog.Close()
                                   Return
                               End If
                               Dim search = DirectCast(dialog, CalsaVex.Search)
                               shown.Add(search.Text & ": " & String.Join(", ", search.Search_List.Items.Cast(Of String)))
                               search.Close()
                           End Sub

        For Each search In typed.ToArray()
            UI.Click(main.SearchButton)
        Next
        UI.Run(Sub() CalsaVex.Publics.filterBarcodes = False)

        Assert.Equal({"Section number search must be a number"}, Dialogs.Messages)
        Assert.Equal({"Search 1-C-L: WIN01 Red wine(Bottle)",
                      "Search 3-SD-L: Apple cider(Bottle), Lager(Bottle), Red wine(Bottle)",
                      "Search 1-B-L: B4 Apple cider(Bottle)"}, shown)
    End Sub

    <Fact>
    Public Sub PreviousCount_WithNoEarlierCountsOpensEmpty()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim rows = -1
        ' the last audit counted nothing in this location
        File.WriteAllLines(Outlet & "\hh_count_order1.txt", {"""LAG01"",2,1,9,0"})

        OnPreviousCount(Sub(previous)
                            rows = previous.Count_List.Items.Count
                            previous.Close()
                        End Sub)

        Assert.Equal(0, rows)
        ' the Count Order screen's own word, and no error from Previous Count
        Assert.Equal({"No counts in this location"}, Dialogs.Messages)
    End Sub
End Class
