Imports System.IO
Imports Xunit
Imports Handheld = CalsaVex.Main

''' <summary>
''' CalsaVex: its start (the licence check), then behind that check through the program's own
''' default instance of Main, with an outlet's files made here (layouts in PLAN.md).
''' </summary>
<Collection("UI")>
Partial Public Class CalsaVexTests
    Private Const Program = "002_CalsaVex/src/bin/Debug/net48/CalsaVex.exe"
    Private Const Outlet = "\liquor\out1"
    Private main As Handheld

    Public Sub New()
        UI.Reset()
        For Each folder In {"\liquor", "\backup"}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        Directory.CreateDirectory(Outlet)
        Dim today = Now.ToString("MM-dd-yyyy")
        File.WriteAllLines(Outlet & "\hh_config.txt", {
            $"""Main Bar"",""1"",1,0,""x"",""{Now.AddDays(-7):MM-dd-yyyy}"",""{today}"",""x"",0,""{today}""",
            """Bar"",2", """Cellar""", """Shelf"""})
        File.WriteAllLines(Outlet & "\HH_Products1.TXT", {
            """listcat"",""Bar"",2,0,0,0,0,0",
            "LAG01,""Lager"",""B1"",0,1,1,""Bottle"",1,1,0,5,0,0,0,3.5,True,5012345678900,1,5012345678917,1.5,0,1,0,1,0,1,0,1,400,1100,0,1",
            "WIN01,""Red wine"",""B2"",2020,2,1,""Bottle"",1,1,0,2,0,0,0,20,True,5000000000017,6,0,1,0,1,0,1,0,1,0,1,0,0,0,1"})
    End Sub

    ''' <summary>Main as the program has it once the licence check has passed (Main_Load's next steps).</summary>
    Private Sub BehindTheLicenceCheck()
        UI.Run(Sub()
                   main = CalsaVex.My.MyProject.Forms.Main
                   main.LaserMain = New datalogic.datacapture.Laser()
                   main.LaserMain.Init()
                   AddHandler main.LaserMain.GoodReadEvent, AddressOf main.LaserMain_GoodReadEvent
               End Sub)
    End Sub

    Private Sub SelectOutlet(index As Integer)
        Dialogs.OnDialog = Sub(dialog)
                               Dim outlets = DirectCast(dialog, CalsaVex.OutletsForm)
                               outlets.Outlet_List.SelectedIndex = index
                               UI.Click(outlets.SelectButton)
                           End Sub
        UI.Run(Sub() GetType(Handheld).GetMethod("OutletsButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {Nothing, Nothing}))
        Dialogs.OnDialog = Nothing
    End Sub

    <Fact>
    Public Sub Start_WithNoAuthorisationFile_SaysSoAndEnds()
        Dim run = New ProgramRun(Program, "", seconds:=20)

        Assert.False(run.Ended)
        Assert.NotEqual(3, run.ExitCode)
        Assert.Matches("^Authorisation file not found\|\|ID \S+\|\|Call Welvenex Technology$", run.Messages.Single())
    End Sub

    <Fact>
    Public Sub SelectOutlet_ReadsItsFilesAndStartsTheAuditTrail()
        BehindTheLicenceCheck()
        SelectOutlet(0)

        Assert.Equal(1, CalsaVex.Publics.outlet_id)
        Assert.Equal("Main Bar", CalsaVex.Publics.outlet_name)
        Assert.Equal("Cellar", CalsaVex.Publics.Location_Name)
        Assert.Equal("Lager", CalsaVex.Publics.Products(1).Description)
        Assert.True(File.Exists(Outlet & "\flag.txt"))
        Assert.Contains("Main Bar, Bar, Cellar", File.ReadAllText(Outlet & "\hh_audit.txt"))
        Assert.True(main.CountButton.Enabled)
    End Sub

    <Fact>
    Public Sub CountByScan_WritesTheCountLine()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne("3")

        Assert.Contains("""LAG01"",3,0", File.ReadAllText(Outlet & "\hh_count1.txt"))
        Assert.Equal(File.ReadAllText(Outlet & "\hh_count1.txt"), File.ReadAllText(Outlet & "\hh_count1b.txt"))
        Assert.Contains("""LAG01"",3,0", File.ReadAllText("\backup\liquor\out1\hh_count1.txt"))
    End Sub

    <Fact>
    Public Sub Outlets_NoneSaysSo_NoneButABackupIsPowerOffAndRestoresThem()
        ' The handheld's programs run from its root, where backup\liquor is \backup\liquor.
        Dim folder = Environment.CurrentDirectory
        Environment.CurrentDirectory = Drive.Linux("C:\")
        Directory.CreateDirectory("\backup\liquor")
        Directory.Move(Outlet, "\backup\liquor\out1")
        BehindTheLicenceCheck()
        SelectOutlet(0)

        Assert.Equal("Power off detected, restoring all outlets", Dialogs.Messages(0))
        Assert.True(File.Exists(Outlet & "\hh_config.txt"))
        Assert.Equal(1, CalsaVex.Publics.outlet_id)

        Directory.Delete("\liquor", True)
        Directory.Delete("\backup", True)
        Dialogs.OnDialog = Sub(dialog) dialog.Close()
        UI.Run(Sub() Call New CalsaVex.OutletsForm().ShowDialog())
        Environment.CurrentDirectory = folder
        Assert.StartsWith("There are no outlets loaded", Dialogs.Messages.Last())
    End Sub

    <Fact>
    Public Sub Exit_WarnsOfUncountedLocationsAndEndsTheAuditTrail()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        Dim closing As New System.ComponentModel.CancelEventArgs()

        UI.Run(Sub() GetType(Handheld).GetMethod("Main_Closing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {main, closing}))

        Assert.False(closing.Cancel)
        Assert.Equal("No counts made for multiple locations. Do you still want to exit?", Dialogs.Messages(0))
        Assert.Equal("Are you sure you want to exit?", Dialogs.Messages(1))
        Assert.Contains("Audit End", File.ReadAllText(Outlet & "\hh_audit.txt"))
    End Sub

    <Fact>
    Public Sub Weigh_TheScalesWeightCountsTheOpenBottle()
        ' The scale stand-in: the frame the scale sends, in the file named like the port, in the handheld's root.
        File.WriteAllText("\COM1", "ST,GS     750 g" & vbCrLf)
        Dim folder = Environment.CurrentDirectory
        Environment.CurrentDirectory = Drive.Linux("C:\")
        BehindTheLicenceCheck()
        SelectOutlet(0)
        UI.Run(Sub()
                   ' as Main_Load opens COM1 once the licence check has passed
                   main.port1 = Activator.CreateInstance(GetType(Handheld).GetField("port1").FieldType, "COM1")
                   AddHandler main.port1.DataReceived, AddressOf main.DataReceivedHandler1
               End Sub)
        Dialogs.OnDialog = Sub(dialog)
                               Dim entry = DirectCast(dialog, CalsaVex.ItemsUnits)
                               UI.Click(entry.GramButton)
                               Assert.Equal("0.5", entry.Items.Text)
                               entry.Process_Items()
                           End Sub

        UI.Run(Sub() main.LaserMain.Scan("5012345678900"))
        Environment.CurrentDirectory = folder

        Assert.Empty(Dialogs.Messages)
        Assert.Contains("""LAG01"",0,500", File.ReadAllText(Outlet & "\hh_count1.txt"))
    End Sub

    <Fact>
    Public Sub SingleScan_CountsAPackFactorAsPacksDoes()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        UI.Run(Sub() GetType(Handheld).GetMethod("Main_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {main, New KeyEventArgs(Keys.F4)}))
        Assert.True(main.singlescan)

        UI.Run(Sub() main.LaserMain.Scan("5012345678917"))

        Assert.Contains("""LAG01"",1,500", File.ReadAllText(Outlet & "\hh_count1.txt"))
    End Sub

    ''' <summary>Scans the lager's barcode and enters items in ItemsUnits.</summary>
    Private Sub CountOne(Optional items As String = "1")
        Dialogs.OnDialog = Sub(dialog)
                               DirectCast(dialog, CalsaVex.ItemsUnits).Items.Text = items
                               DirectCast(dialog, CalsaVex.ItemsUnits).Process_Items()
                           End Sub
        UI.Run(Sub() main.LaserMain.Scan("5012345678900"))
    End Sub

    <Fact>
    Public Sub CountCheck_ShowsTheCountsSinceTheLastResetAndZCResets()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne()
        CountOne()
        UI.Click(main.CountButton)
        UI.Click(main.ZeroCountButton)
        CountOne()
        UI.Click(main.CountButton)

        Assert.Equal({"Number of counts" & vbLf & vbLf & "2", "Number of counts" & vbLf & vbLf & "1"}, Dialogs.Messages)
        Dim audit = File.ReadAllText(Outlet & "\hh_audit.txt")
        Assert.Matches("Count Check 2[\s\S]*Count Check Reset[\s\S]*Count Check 1", audit)
    End Sub

    <Fact>
    Public Sub UnknownBarcode_OpensTheUnknownBarcodeForm()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim shown As Form = Nothing
        Dialogs.OnDialog = Sub(dialog)
                               shown = dialog
                               dialog.Close()
                           End Sub

        UI.Run(Sub() main.LaserMain.Scan("9999999999999"))

        Assert.IsType(Of CalsaVex.UnknownBarcodeForm)(shown)
        Assert.Equal("9999999999999", CalsaVex.My.MyProject.Forms.UnknownBarcodeForm.barcode)
    End Sub

    <Fact>
    Public Sub CountByPackBarcode_CountsPacksTimesTheFactor_ACodeTypedNextSingly()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dialogs.OnDialog = Sub(dialog)
                               If TypeOf dialog Is CalsaVex.Packs Then
                                   DirectCast(dialog, CalsaVex.Packs).Items.Text = "2"
                                   DirectCast(dialog, CalsaVex.Packs).Process_Items()
                               Else
                                   DirectCast(dialog, CalsaVex.ItemsUnits).Items.Text = "1"
                                   DirectCast(dialog, CalsaVex.ItemsUnits).Process_Items()
                               End If
                           End Sub

        UI.Run(Sub() main.LaserMain.Scan("5000000000017"))
        ' a code submits itself at its fifth character
        UI.Run(Sub()
                   main.ProductCode.Text = "LAG01"
                   GetType(Handheld).GetMethod("ProductCode_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {main.ProductCode, New KeyEventArgs(Keys.D1)})
               End Sub)

        Dim counts = File.ReadAllText(Outlet & "\hh_count1.txt")
        Assert.Contains("""WIN01"",12,0", counts)
        Assert.Contains("""LAG01"",1,0", counts)
    End Sub

    Private Sub Enter(box As TextBox, text As String)
        UI.Run(Sub()
                   box.Text = text
                   GetType(Handheld).GetMethod(box.Name & "_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {box, New KeyEventArgs(Keys.Enter)})
               End Sub)
    End Sub

    <Fact>
    Public Sub CountByTypedBarcodeOrCode_AndEnterOnAnEmptyBoxRecountsTheLastProduct()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        Dim entries = 0
        Dialogs.OnDialog = Sub(dialog)
                               entries += 1
                               DirectCast(dialog, CalsaVex.ItemsUnits).Items.Text = CStr(entries)
                               DirectCast(dialog, CalsaVex.ItemsUnits).Process_Items()
                           End Sub

        Enter(main.Barcode, "5012345678900")
        Enter(main.ProductCode, "win01")
        Enter(main.ProductCode, "")

        Dim counts = File.ReadAllText(Outlet & "\hh_count1.txt")
        Assert.Equal(3, entries)
        Assert.Contains("""LAG01"",1,0", counts)
        Assert.Contains("""WIN01"",5,0", counts)
    End Sub

    <Fact>
    Public Sub Outlets_AfterClearingTheCurrentOutletAnotherOnePickedIsLoaded()
        Directory.CreateDirectory("\liquor\out2")
        For Each name In {"hh_config.txt", "HH_Products1.TXT"}
            File.WriteAllText("\liquor\out2\" & name, File.ReadAllText(Outlet & "\" & name).Replace("""Main Bar"",""1""", """Zed Bar"",""2"""))
        Next
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne()
        Dialogs.Answers.Enqueue(DialogResult.Yes)
        Dialogs.OnDialog = Sub(dialog)
                               Dim outlets = DirectCast(dialog, CalsaVex.OutletsForm)
                               outlets.Outlet_List.SelectedIndex = 0
                               UI.Click(outlets.ClearButton)
                               outlets.Outlet_List.SelectedIndex = 1
                               UI.Click(outlets.SelectButton)
                           End Sub

        UI.Run(Sub() GetType(Handheld).GetMethod("OutletsButton_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {Nothing, Nothing}))

        Assert.True(Dialogs.Messages(0).StartsWith("This will clear the count and audit trail for") AndAlso Dialogs.Messages(0).Contains("Main Bar"), Dialogs.Messages(0))
        Assert.False(File.Exists(Outlet & "\hh_count1.txt"))
        Assert.Equal(2, CalsaVex.Publics.outlet_id)
        Assert.Equal("Zed Bar", CalsaVex.Publics.outlet_name)
    End Sub

    <Fact>
    Public Sub SelectOutlet_ContinuesAnExistingCountAndWarnsOfAPeriodEndFarFromToday()
        Dim config = File.ReadAllLines(Outlet & "\hh_config.txt")
        config(0) = config(0).Replace($"""{Now:MM-dd-yyyy}"",""x""", """01-31-2020"",""x""")
        File.WriteAllLines(Outlet & "\hh_config.txt", config)
        File.WriteAllText(Outlet & "\hh_count1.txt", """WIN01"",4,0" & vbCrLf)
        File.Copy(Outlet & "\hh_count1.txt", Outlet & "\hh_count1b.txt")
        BehindTheLicenceCheck()
        SelectOutlet(0)

        Assert.StartsWith("Period end date : 31-1-2020", Dialogs.Messages(0))
        Assert.Equal("Continuing the count", Dialogs.Messages(1))
        Assert.Equal(4, CalsaVex.Publics.Products(2).CloseItems)
        Assert.Contains("Old Count file read", File.ReadAllText(Outlet & "\hh_audit.txt"))
    End Sub

    <Fact>
    Public Sub ItemsUnits_TakesDecimalsMultipliersAndKilograms()
        BehindTheLicenceCheck()
        SelectOutlet(0)
        CountOne("2.5")
        CountOne("3x6")
        Dialogs.OnDialog = Sub(dialog)
                               Dim entry = DirectCast(dialog, CalsaVex.ItemsUnits)
                               entry.Items.Text = "0.75"
                               UI.Click(entry.KiloButton)
                               entry.Process_Items()
                           End Sub
        UI.Run(Sub() main.LaserMain.Scan("5012345678900"))

        ' 2.5 + 3 x 6 + (750 g between 400 g empty and 1100 g full: 0.5) = 21 items
        Assert.Contains("""LAG01"",21,0", File.ReadAllText(Outlet & "\hh_count1.txt"))
    End Sub
End Class
