' Main counting screen of a handheld stock-count program. It reads a product code from the laser
' scanner, from the barcode box or from the typed code box, and adds the counted quantity to that
' product's closing stock. Main_Load checks the device authorisation and then calls
' OutletsButton_Click, which runs Load_Outlet to build the outlet's file paths, read its config,
' product and count files, and open the audit trails. Each code passes through process_barcode,
' then Process_ProdCode, then either an automatic single-scan count or an ItemsUnits/Packs dialog,
' and finally Display_Product_Counts. These steps share state through Publics, such as prod_index,
' last_product_code, bcfactor, new_Items and new_Units. The scanner is switched off while most
' modal dialogs are open.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading

Public Class Main
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' response is not read or written by any code in this form.
    ''' </summary>
    Dim response As Integer
    Public searchform As Search
    ''' <summary>
    ''' Toggled by F4. When True, each recognised code adds one item or unit straight away instead
    ''' of opening a quantity dialog.
    ''' </summary>
    Public singlescan As Boolean

    Private Sub Main_Activated(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Activated
        If Publics.SettingUp Then
            If CopyrightShown Then
                Publics.SettingUp = False
                ProductCode.Text = ""
            End If
        End If
    End Sub

    Private Sub Main_Closing(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles Me.Closing
        ' The scanner is off while the exit check runs and back on afterwards, unless it was disposed.
        LaserMain.ScannerEnabled = False
        ' The exit check runs only once an outlet has been loaded, because outlet_id stays 0 until
        ' Load_Outlet succeeds. If the check fails, the close is cancelled and the scanner is
        ' turned back on below. If it passes, the audit files are closed and the scanner is
        ' disposed before the form goes away.
        If Publics.outlet_id > 0 Then
            If Not Checks.Check_Exit() Then
                e.Cancel = True
            Else
                AuditTrailFile.close_AuditTrail_File()
                TechAuditTrailFile.close_TechAuditTrail_File()
                LaserMain.Dispose()
                Exit Sub
            End If
        End If
        LaserMain.ScannerEnabled = True
    End Sub


    Private Sub Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape goes through Close, so the same exit check in Main_Closing applies as for any
        ' other close.
        If e.KeyCode = Keys.Escape Then
            Close()
        End If

        ' F4 flips both the mode flag and the visibility of its indicator label on each press.
        If e.KeyCode = Keys.F4 Then
            singlescan = Not singlescan
            singlescanlabel.Visible = Not singlescanlabel.Visible
        End If
    End Sub

    ''' <summary>
    ''' Set only in Main_Load, after the authorisation file is accepted. Main_Activated reads it to
    ''' leave setup mode.
    ''' </summary>
    Dim CopyrightShown As Boolean ' flag to indicate the copyright form has been shown
    ''' <summary>
    ''' Length at which a typed product code is submitted without Enter. GetReturnDigitsValue sets
    ''' it when an outlet loads.
    ''' </summary>
    Dim ReturnDigits As Integer
    Dim last_battery_level As Integer ' to keep track of the relative level of the battery

    ''' <summary>
    ''' Startup order matters. The form is shown and pumped first. The device serial number is then
    ''' read, because the authorisation check needs it. The scanner is created and hooked before any
    ''' outlet is loaded, because Load_Outlet re-initialises and enables it. A failed authorisation
    ''' or a cancelled outlet choice kills the process outright instead of closing the form.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Errorhandler
        Publics.SettingUp = True
        singlescan = False

        Me.Text = "CalsaVex 11.1b"
        ' Showing and pumping messages here lets the form paint before the slower device and file
        ' work below.
        Me.Show() ' bring up the main form, BEFORE loading the config file and getting the Device

        Application.DoEvents()
        'NOW it's safe to do all that stuff
        Dim serialNumber As String = ""
        Device1.GetSerialNumber(serialNumber) ' get the device serial number
        LaserMain = New datalogic.datacapture.Laser()
        LaserMain.Init()
        ' Every good read from the scanner is routed to LaserMain_GoodReadEvent for as long as the
        ' form lives.
        AddHandler LaserMain.GoodReadEvent, AddressOf LaserMain_GoodReadEvent

        If AuthCode.Read_BinaryAuth_File(serialNumber) Then 'check authorisation code
            CopyrightShown = True


            Dim security As New Security
            security.ShowDialog()
            security.Dispose()
            security = Nothing

            Application.DoEvents()


            ' Calls the Outlets button handler directly with no sender, so outlet selection and
            ' Load_Outlet run exactly as on a button press.
            OutletsButton_Click(Nothing, Nothing)  'show list of outlets
            ' outlet_id is still 0 only when no outlet was loaded, for example when the outlet
            ' list was cancelled.
            If Publics.outlet_id = 0 Then ' no outlet selected i.e. cancelled. End program
                System.Diagnostics.Process.GetCurrentProcess().Kill()
            End If

            ' COM1 is set up for 9600 baud, 8 data bits, no parity, one stop bit and no handshake,
            ' with RTS and DTR raised and a 3-second read timeout. Incoming data is appended by
            ' DataReceivedHandler1.
            port1 = New System.IO.Ports.SerialPort("COM1")
            port1.BaudRate = 9600
            port1.Parity = System.IO.Ports.Parity.None
            port1.StopBits = System.IO.Ports.StopBits.One
            port1.DataBits = 8
            port1.Handshake = System.IO.Ports.Handshake.None
            port1.RtsEnable = True
            port1.DtrEnable = True
            port1.ReadTimeout = 3000


            AddHandler port1.DataReceived, New System.IO.Ports.SerialDataReceivedEventHandler(AddressOf DataReceivedHandler1)

        Else

            System.Diagnostics.Process.GetCurrentProcess().Kill()
        End If
Errorexit: Exit Sub
' Any error during startup shows its description and pauses 10 seconds before leaving the handler.
' The form stays up in whatever state was reached.
Errorhandler:

        MsgBox(Err.Description)
        System.Threading.Thread.Sleep(10000)
        Resume Errorexit
        Resume Next

    End Sub


    ''' <summary>
    ''' Returns True once a nonzero selected outlet has been processed without error, even if the
    ''' config or product read failed. In that case only the local flag c stays False, and the count
    ''' buttons are disabled. Returns False when no outlet is selected or when an error occurs
    ''' before the return value is set. OutletsButton_Click uses that result to decide whether to
    ''' exit.
    ''' </summary>
    Private Function Load_Outlet() As Boolean
        Dim c As Boolean, ReadCountFileOK As Boolean

        On Error GoTo Errorhandler
        ' selected_outlet_id is 0 when the outlet dialog made no choice. Nothing is loaded then,
        ' and the function returns False.
        If Not (selected_outlet_id = 0) Then
            reloadOutlet = False
            ' Each outlet load starts on bar 1. Later bar changes go through BarsButton_Click.
            Publics.Bar_ID = 1
            Publics.outlet_id = Publics.selected_outlet_id
            ' All outlet files sit under \liquor plus this folder. Example: outlet 3 gives
            ' "\liquor\out3\hh_audit.txt" and "\liquor\out3\hh_config.txt".
            Publics.outlet_dir = "\out" & CStr(Publics.outlet_id)
            Publics.Audit_Trail_File = "\liquor" & Publics.outlet_dir & "\hh_audit.txt"
            Publics.Tech_Audit_Trail_File = "\liquor" & Publics.outlet_dir & "\hh_tech_audit.txt"
            Publics.Changes_File = "\liquor" & Publics.outlet_dir & "\hh_change.txt"
            Publics.Config_File = "\liquor" & Publics.outlet_dir & "\hh_config.txt"
            Publics.Count_File = "\liquor" & Publics.outlet_dir & "\hh_count1.txt"
            Publics.Temp_Config_File = "\liquor" & Publics.outlet_dir & "\hh_contmp.txt"
            Publics.flag_file = "\liquor" & Publics.outlet_dir & "\flag.txt"



            ' Read_Config_File fills num_bars and the bar and location names used below. The bar
            ' choice button is hidden when the outlet has a single bar.
            If ConfigFile.Read_Config_File(Publics.Bar_ID) Then
                'Check num_bars to see if it needs to be changed
                If Publics.num_bars = 1 Then
                    BarsButton.Visible = False
                Else
                    BarsButton.Visible = True
                End If
                Barcode.ForeColor = Drawing.Color.Red
                Barcode.Text = "Reading products ..."
                Cursor.Current = Cursors.WaitCursor
                Application.DoEvents()
                If ProductsFile.read_Products_File(Publics.Bar_ID, True) Then
                    Barcode.ForeColor = Drawing.Color.Black
                    Barcode.Text = ""
                    ReadCountFileOK = False
                    ' An existing count file or audit trail means a count for this outlet is
                    ' already under way, so the user is told it is being continued.
                    If File.Exists(Publics.Count_File) _
                    Or File.Exists(Publics.Audit_Trail_File) Then
                        ReadCountFileOK = False
                        Beeper1.Beep()
                        MsgBox("Continuing the count", MsgBoxStyle.Information, "Continue")
                    End If
                    ' The flag file is created and the backups are taken before the audit trail is
                    ' opened. The audit copy is therefore made before any new header lines are
                    ' written.
                    FlagFile.create_flag_file()
                    '08-04-2009 copy to backup folder if backups on
                    copy_files_to_backup(Publics.selected_outlet_id, "S"c, True)
                    'Make a copy of audit file if it's to be overwritten
                    copy_files_to_backup(Publics.selected_outlet_id, "A"c, True)

                    If AuditTrailFile.open_AuditTrail_File(ReadCountFileOK) Then
                        TechAuditTrailFile.open_TechAuditTrail_File(ReadCountFileOK)
                        'Write audit information to the trail file
                        AuditTrailFile.write_AuditTrail_File(Publics.outlet_name _
                            & ", " & Publics.Bar_Name & ", " & Publics.Location_Name)
                        AuditTrailFile.write_AuditTrail_File("Change Bar - " _
                            & CStr(Publics.Bar_ID & " - " & Publics.Bar_Name & " - " _
                            & Format(Now, "d MMM H:mm")))
                        AuditTrailFile.write_AuditTrail_File("Change Loc - " _
                            & CStr(Publics.Location_ID & " - " & Publics.Location_Name _
                            & " - " & Format(Now, "d MMM H:mm")))

                        ' The screen is reset for counting only if the count file is read
                        ' successfully. Otherwise c stays False and the buttons are disabled.
                        If CountFile.Read_Count_File(Publics.Bar_ID, ReadCountFileOK) Then

                            ' And is not short-circuiting here, so both the sections and the
                            ' subsections files are read whatever the first result is. The
                            ' combined result is not acted on.
                            If SectionsFile.read_sections_file And SubsectionsFile.read_subsections_file Then
                            End If



                            ' ReturnDigits depends on the products just read, so it is computed
                            ' only after read_Products_File.
                            GetReturnDigitsValue()
                            check_open_trans()

                            display_outlet_details()
                            'set the form labels appropriatly

                            c = True
                            Description.Text = ""
                            Barcode.Text = ""
                            OpeningStockLabel.Text = ""
                            ClosingStockLabel.Text = ""
                            LastCountLabel.Text = ""
                            SellingPriceLabel.Text = ""
                            SizeDescLabel.Text = ""
                            UnitsLabel.Text = ""
                            Publics.selected_prodcode = ""
                            Publics.last_product_code = ""
                            Publics.last_product_description = ""
                            Publics.last_product_sizedesc = ""
                            ' Per-session counters restart for the new outlet. Flag_Count restarts
                            ' at 1, and there is no current or last counted product.
                            Publics.CountsMade = False
                            Publics.Flag_Count = 1
                            Publics.Count_Since_Flag = 0
                            Publics.last_counted_product_index = -1
                            Publics.prod_index = 0
                        End If
                    End If ' open audit trail file
                Else
                    Barcode.Text = "Select another outlet"

                End If 'read prodcuts file
            End If 'read config file
            ' Runs after any load attempt for a nonzero outlet, whether or not it succeeded. The
            ' scanner is re-initialised and enabled here, which Main_Load and OutletsButton_Click
            ' rely on.
            Cursor.Current = Cursors.Default
            Me.Refresh()
            SellingPriceLabel.TextAlign = ContentAlignment.TopLeft
            LaserMain.ScannerEnabled = True
            LaserMain.Init()
            Load_Outlet = True
            ' c is True only when the config, product, audit trail and count files were all
            ' handled, so the counting buttons are enabled only then.
            If c Then 'products loaded ok - enable buttons
                SearchButton.Enabled = True
                SellPriceButton.Enabled = True
                AuditTrailButton.Enabled = True
                LocationsButton.Enabled = True
                AddProductButton.Enabled = True
                UncountedButton.Enabled = True
                BarsButton.Enabled = True
                UserFlagButton.Enabled = True
                CountButton.Enabled = True
                ZeroCountButton.Enabled = True
                CountedButton.Enabled = True

            Else
                Barcode.Text = ""
                'disable buttons
                SearchButton.Enabled = False
                SellPriceButton.Enabled = False
                AuditTrailButton.Enabled = False
                LocationsButton.Enabled = False
                AddProductButton.Enabled = False
                UncountedButton.Enabled = False
                BarsButton.Enabled = False
                UserFlagButton.Enabled = False
                CountButton.Enabled = False
                ZeroCountButton.Enabled = False
                CountedButton.Enabled = False
            End If
        Else
        End If
' Both the normal path and the error path end here so the wait cursor is always cleared.
Errorexit:
        Cursor.Current = Cursors.Default
        Exit Function
Errorhandler:
        MsgBox(Err.Description)

        Resume Errorexit
        Resume Next
    End Function

    ''' <summary>
    ''' Called for each good scanner read. The barcode text is cut at its first carriage return, but
    ''' only if that return is after the first character. Example: "12345\r" becomes "12345". Every
    ''' read is logged to the tech audit trail, marked as single-scan or normal. Codes over 20
    ''' characters are rejected. The scans counter goes up on every read, including rejected ones.
    ''' </summary>
    Public Sub LaserMain_GoodReadEvent(ByVal sender As datalogic.datacapture.ScannerEngine)
        Dim code As String, firstCR As Integer
        Barcode.Text = ""
        code = LaserMain.BarcodeDataAsText
        firstCR = InStr(code, vbCr)
        If firstCR > 1 Then code = Strings.Left(code, firstCR - 1)
        Barcode.Text = code

        If singlescan Then
            TechAuditTrailFile.write_TechAuditTrail_File("Singlescan " & code)
        Else
            TechAuditTrailFile.write_TechAuditTrail_File("Scan " & code)
        End If
        If Len(Barcode.Text) > 20 Then
            MsgBox("Barcode too long", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Scan")
        Else
            ' prod_index is zeroed so that a failed lookup in process_barcode cannot leave the
            ' previous product selected.
            Publics.prod_index = 0
            process_barcode()
        End If
        scans += 1
    End Sub

    ''' <summary>
    ''' The text is trimmed on every key. Only Enter submits the code. An empty box is ignored, and
    ''' the same 20-character limit as for scanner reads applies.
    ''' </summary>
    Private Sub Barcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode.KeyDown
        Barcode.Text = Barcode.Text.Trim
        If e.KeyCode = Keys.Enter Then
            If Len(Barcode.Text) > 20 Then
                MsgBox("Barcode too long", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Scan")
            Else
                If Barcode.Text.Length > 0 Then ' see if anything has been entered
                    Publics.prod_index = 0
                    process_barcode()

                End If
                e.Handled = True
                Barcode.Text = Barcode.Text.Trim

            End If

        End If
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Maps a barcode to a product index through FindBarcodes, where 0 means unknown. A known
    ''' barcode copies the product into the last_* fields. It also takes the barcode's pack factor
    ''' into bcfactor and loads the product code into the code box before running Process_ProdCode.
    ''' An unknown barcode gives four short beeps and opens UnknownBarcodeForm with the barcode.
    ''' </summary>
    Private Sub process_barcode()
        Publics.selected_prodcode = ""
        Publics.prod_index = FindBarcodes.FindBarcode(Barcode.Text)
        If Not Publics.prod_index = 0 Then
            Publics.last_product_code = Publics.Products(Publics.prod_index).Code
            Publics.last_product_description = Publics.Products(Publics.prod_index).Description
            Publics.last_product_sizedesc = Publics.Products(Publics.prod_index).SizeDesc
            Publics.last_item = Publics.prod_index
            ' bcfactor comes from the specific barcode, not the product. A pack barcode makes
            ' Process_ProdCode open the Packs dialog or, in single-scan mode, count a multiple.
            Publics.bcfactor = Utils.GetBCFactor(Publics.prod_index, Barcode.Text)
            ProductCode.Text = Publics.Products(Publics.prod_index).Code
            Process_ProdCode()
        Else
            Beep()
            Thread.Sleep(100)
            Beep()
            Thread.Sleep(100)
            Beep()
            Thread.Sleep(100)
            Beep()
            Dim weights As Boolean = True

            Dim found_index As Integer

            Dim searchFocus As Boolean
            If searchform Is Nothing Then
                searchFocus = False
            Else

                ' If a search list is focused when an unknown barcode arrives, the product
                ' highlighted there becomes the last product. SelectedIndex is zero-based, so it
                ' is shifted by one before the lookup in p_index.
                If searchform.Search_List.Focused Then
                    searchFocus = True
                    found_index = searchform.p_index(searchform.Search_List.SelectedIndex + 1)

                    Publics.last_product_code = Products(found_index).Code
                    Publics.last_product_description = Products(found_index).Description
                    Publics.last_product_sizedesc = Products(found_index).SizeDesc
                    Publics.last_item = found_index
                End If
            End If

            UnknownBarcodeForm.barcode = Barcode.Text
            UnknownBarcodeForm.ShowDialog()

        End If

        ' Display_Product_Info sets selected_prodcode, so it is cleared after each barcode. A
        ' later dialog check then does not mistake it for a search selection.
        Publics.selected_prodcode = ""

    End Sub


    Private Sub ProductCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductCode.TextChanged

    End Sub


    ''' <summary>
    ''' Enter submits the code in the box. Enter on an empty box repeats the last product. F1 or the
    ''' period key opens a code search, F2 a description search and F3 a bin search, each seeded
    ''' with the box text in upper case. Any other key can submit the code automatically once its
    ''' length equals ReturnDigits.
    ''' </summary>
    Private Sub ProductCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProductCode.KeyDown

        If e.KeyCode = Keys.Enter Then

            ' Line breaks left by a scanner or paste are stripped before the comparison with the
            ' last product.
            ProductCode.Text = ProductCode.Text.Trim.Replace(vbCr, "").Replace(vbLf, "").Replace(vbCrLf, "")
            If ProductCode.Text = "" Then ProductCode.Text = last_product_code
            If Not ProductCode.Text = "" Then
                ' Typing a different code drops any pack factor left from a scanned barcode, so
                ' the quantity dialog falls back to ItemsUnits.
                If Not ProductCode.Text = last_product_code Then
                    Barcode.Text = ""
                    bcfactor = 1 ' just in case it was set from a barcode scan
                End If
                last_product_code = ProductCode.Text
                Process_ProdCode()
            End If
        Else
            If e.KeyCode = Keys.Escape Then Return
            ' Every non-Enter key clears all search-type flags, so only the key just pressed can
            ' start a search.
            code_search = False
            desc_search = False
            bin_search = False
            sect_search = False
            search_prefix = ""
            If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
                code_search = True
            ElseIf e.KeyCode = Keys.F2 Then
                desc_search = True
            ElseIf e.KeyCode = Keys.F3 Then
                bin_search = True
            End If
            If code_search Or desc_search Or bin_search Then
                search_prefix = UCase(Strings.Left(ProductCode.Text, Len(ProductCode.Text)))
                TechAuditTrailFile.write_TechAuditTrail_File("Main " & search_prefix & " " & e.KeyCode)
                'do search
                Dim s As New Search
                searchform = s
                s.ShowDialog()
                Me.Refresh()
                Me.Focus()
                ProductCode.Focus()
                ProductCode.Text = ""

                ' see if a product was selected from the search form
                If Not (selected_prodcode = "") Then
                    ProductCode.Text = selected_prodcode
                    selected_prodcode = ""
                    last_product_code = ProductCode.Text
                    Process_ProdCode()
                End If
                s.Dispose()
                s = Nothing
            Else
                ' see if a product was selected from the search form
                If selected_prodcode = "" Then
                    Application.DoEvents()
                    ' Auto-submit fires only when the length matches ReturnDigits exactly and the
                    ' code does not end in a period, because the period key is reserved for
                    ' starting a code search.
                    If Len(ProductCode.Text) = ReturnDigits Then
                        If Not Strings.Right(ProductCode.Text, 1) = "." Then
                            ' As on Enter, a different code drops an earlier scan's pack factor.
                            If Not ProductCode.Text = last_product_code Then Barcode.Text = "" : bcfactor = 1
                            last_product_code = ProductCode.Text
                            Process_ProdCode()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works on the code in the code box, upper-cased. Each character must be a digit or A–Z, and a
    ''' carriage return ends the check early. Example: "ab12" passes as "AB12", while "AB-12" fails
    ''' at "-". A valid code is looked up with FindProducts, where 0 means not found. A found
    ''' product is displayed and counted, either at once in single-scan mode or through a quantity
    ''' dialog.
    ''' </summary>
    Sub Process_ProdCode()
        Dim ok As Boolean = True
        Dim count As Integer = 1
        Dim test_String As String

        Dim code As String
        code = UCase(ProductCode.Text)

        While count <= Len(code) And ok
            test_String = Mid(code, count, 1)
            If Not Asc(test_String) = 13 Then
                If (test_String >= "0" And test_String <= "9") Or _
                (test_String >= "A" And test_String <= "Z") Then
                Else
                    ok = False
                End If
            Else
                ' Setting count to the length makes the increment below end the loop, so anything
                ' after a carriage return is not checked.
                count = Len(code)
            End If
            count = count + 1
        End While

        If ok Then
            'find if the product code exists in the Products file
            Publics.prod_index = FindProducts.FindProduct(code)
            If Not Publics.prod_index = 0 Then 'product exists

                Publics.last_product_code = code
                Publics.last_product_description = _
                Publics.Products(Publics.prod_index).Description
                Publics.last_product_sizedesc = _
                Publics.Products(Publics.prod_index).SizeDesc
                'define new item and unit counts according to the
                'following *only* if singlescan is ON

                'this code itended to make ingle scanning easier.
                'we pass in the bc facor (or 1 for a simple product code)


                Display_Product_Info()
                ' count_added is cleared before counting. In the dialog path it decides whether
                ' the dialog produced a count to apply.
                Publics.count_added = False
                If singlescan Then

                    ' Single scan counts one scan as a single multiple, whatever was set by
                    ' earlier dialogs.
                    Publics.new_items_multiplier = 1
                    ' A packaging barcode's factor splits into whole items and a fraction of
                    ' SizeNumber units. Example: SizeNumber 700 with factor 2.5 gives 2 items and
                    ' 350 units. When SizeNumber is 1, the whole part goes to items, the fraction to thousandths.
                    If bcfactor <> 1 Then
                        'a packaging barcode was scaned
                        If Products(Publics.prod_index).SizeNumber = 1 Then
                            ' A fractional factor keeps its fraction in thousandths, as Packs does.
                            new_Items = Fix(bcfactor) 'sold by units
                            ' Example: factor 2.5 on a product with SizeNumber 1 gives 2 items and
                            ' 500 units.
                            new_Units = (bcfactor - new_Items) * 1000
                        Else
                            new_Units = Publics.Products(Publics.prod_index).SizeNumber * (bcfactor - Math.Floor(bcfactor))
                            new_Items = 1 * Math.Floor(bcfactor)
                            'Items sold by weight in kg.grams
                        End If

                    Else
                        ' A plain code in single-scan mode counts one whole item when SizeNumber
                        ' is 1, or else one unit.
                        If Products(Publics.prod_index).SizeNumber = 1 Then
                            new_Items = 1
                            new_Units = 0
                        Else
                            new_Units = 1
                            new_Items = 0
                            'Items sold by weight in kg.grams
                        End If

                    End If ' if we have a bcfator

                    ' Marks the current bar and location as having counts and the session as
                    ' having counts made. Display_Product_Counts then applies new_Items and
                    ' new_Units.
                    LocationCounts(Publics.Bar_ID, Publics.Location_ID) = True
                    count_added = True
                    CountsMade = True
                    Display_Product_Counts()

                Else ' non-single scan mode
                    ' The scanner is off while the quantity dialog is open. It is re-initialised
                    ' as well as re-enabled afterwards.
                    LaserMain.ScannerEnabled = False
                    Dim c As Form
                    ' A bcfactor of 1 means a plain code or a single-unit barcode, which gets the
                    ' items/units entry. Any other factor opens the Packs dialog, placed at the
                    ' left edge.
                    If bcfactor = 1 Then
                        c = New ItemsUnits
                    Else
                        c = New Packs
                        c.Left = 0
                    End If
                    c.ShowDialog()
                    LaserMain.Init()
                    LaserMain.ScannerEnabled = True

                    ProductCode.Focus()
                    ' Counts are applied only if the dialog set count_added. Otherwise the code
                    ' box is cleared and nothing is added.
                    If count_added Then
                        Display_Product_Counts()
                    Else
                        ProductCode.Text = ""
                    End If
                    c.Dispose()
                    c = Nothing
                End If
            Else
                Beep()
                MsgBox("Product not found - " & code, , "CalsaVex")
                ProductCode.Focus()
                clear()
                Publics.last_product_code = ""
            End If
        Else
            Beep()

            MsgBox("Product Code must be letters or digits only." & _
            vbCrLf & vbCrLf & "You entered " & code, , "CalsaVex")
            ProductCode.Focus()
            clear()
            Publics.last_product_code = ""
        End If

        ' scanning is reset at the end of every path, whether the code was valid, unknown or
        ' rejected.
        Publics.scanning = False

    End Sub


    ''' <summary>
    ''' Public variant that takes the code as given, without upper-casing it, so lower-case letters
    ''' fail the character check. A found product is displayed and Display_Product_Counts is run
    ''' with whatever new_Items and new_Units the caller has set. It does not change
    ''' last_product_code itself apart from what Display_Product_Info sets. An unknown but valid
    ''' code shows nothing.
    ''' </summary>
    Public Sub Process_ProdCode(ByVal code As String)
        Dim ok As Boolean = True
        Dim count As Integer = 1
        Dim test_String As String


        While count <= Len(code) And ok
            test_String = Mid(code, count, 1)
            If Not Asc(test_String) = 13 Then
                If (test_String >= "0" And test_String <= "9") Or _
                (test_String >= "A" And test_String <= "Z") Then
                Else
                    ok = False
                End If
            Else
                count = Len(code)
            End If
            count = count + 1
        End While

        If ok Then
            'find if the product code exists in the Products file
            Publics.prod_index = FindProducts.FindProduct(code)
            If Not Publics.prod_index = 0 Then 'product exists
                Display_Product_Info()
                Display_Product_Counts()
                ProductCode.Focus()
            End If
        Else
            Beep()
            MsgBox("Product not found - " & code, , "CalsaVex")
            ProductCode.Focus()

        End If

        Publics.scanning = False

    End Sub

    ''' <summary>
    ''' ReturnDigits becomes the length of the longest product code, capped at 5. Example: codes up
    ''' to 4 characters give 4, codes of 8 characters give 5. With no products, the longest length
    ''' stays 0 and so does ReturnDigits.
    ''' </summary>
    Private Sub GetReturnDigitsValue()
        On Error GoTo Errorhandler
        ReturnDigits = 5
        Dim prod_ind, temp_length, max_length As Integer
        For prod_ind = 1 To num_products
            temp_length = Len(Products(prod_ind).Code)
            If temp_length > max_length Then
                max_length = temp_length
            End If
        Next prod_ind
        If max_length < ReturnDigits Then
            ReturnDigits = max_length
        End If
Errorexit: Exit Sub
Errorhandler:
        MsgBox(Err.Description)
        Resume Errorexit
        Resume Next

    End Sub


    Private Function check_outlet_data(ByVal outid As Long) As Boolean
        Dim tempStr As String

        On Error GoTo Errorhandler
        ' Example: outid 3 gives "\liquor\out3\HH_Products1.txt". The function returns False when
        ' the file is missing.
        tempStr = "\liquor\out" & outid & "\HH_Products1.txt"
        If System.IO.File.Exists(tempStr) Then
            check_outlet_data = True
        Else

            MsgBox("No data for Outlet " & outid, , "CalsaVex")
        End If
' The function also returns False when an error is raised while checking.
Errorexit: Exit Function
Errorhandler:
        MsgBox(Err.Description)
        Resume Errorexit
        Resume Next
    End Function

    ''' <summary>
    ''' Scans the products for any nonzero opening or transfer quantity, in items or units. Setting
    ''' count to num_products stops the loop after the first hit. The warning appears only when
    ''' every product has none.
    ''' </summary>
    Private Function check_open_trans() As Integer
        Dim count As Integer, data_in As Boolean
        On Error GoTo Errorhandler
        For count = 1 To num_products
            If (Not Products(count).OpenItems = 0) _
            Or (Not Products(count).TransItems = 0) _
            Or (Not Products(count).OpenUnits = 0) _
            Or (Not Products(count).TransUnits = 0) Then
                data_in = True
                count = num_products
            End If
        Next count
        If Not data_in Then
            MsgBox("Warning - there are no opening stocks or transfers", , "CalsaVex")
        End If
Errorexit: Exit Function
Errorhandler:
        MsgBox(Err.Description)
        Resume Errorexit
        Resume Next

    End Function

    ''' <summary>
    ''' Blanks the code box and all product labels. Callers that need the last product forgotten
    ''' also clear last_product_code.
    ''' </summary>
    Sub clear()
        Barcode.Text = ""
        ProductCode.Text = ""
        Description.Text = ""
        SizeDescLabel.Text = ""
        UnitsLabel.Text = ""
        SellingPriceLabel.Text = ""
        OpeningStockLabel.Text = ""
        ClosingStockLabel.Text = ""
        LastCountLabel.Text = ""

    End Sub

    ''' <summary>
    ''' Fills the product labels from Products(prod_index). It also makes that product the last and
    ''' selected product, so other buttons and a later Enter on an empty box act on it.
    ''' </summary>
    Sub Display_Product_Info()
        ' display the information about the selected product on the form.
        ' set the form labels appropriatly

        If Publics.Products(prod_index).Vintage = 0 Then
            Description.Text = Publics.Products(prod_index).Description
        Else
            Description.Text = Publics.Products(prod_index).Description _
            & " " & Format(Publics.Products(prod_index).Vintage, "0")
        End If
        SizeDescLabel.Text = Publics.Products(prod_index).SizeDesc
        UnitsLabel.Text = Publics.Products(prod_index).UOM

        ' For products with SizeNumber 1, stock is shown as items plus units in thousandths.
        ' Example: 3 items and 250 units become "3.250", displayed as 3.25. The sign comes from
        ' either part being negative, and absolute values are used for the digits.
        If Publics.Products(prod_index).SizeNumber = 1 Then
            OpeningStockLabel.Text = ""
            If Publics.Products(prod_index).OpenItems < 0 _
            Or Publics.Products(prod_index).OpenUnits < 0 Then
                OpeningStockLabel.Text = "-"
            End If
            OpeningStockLabel.Text = OpeningStockLabel.Text _
                 & Math.Abs(Publics.Products(prod_index).OpenItems) & "." _
                 & Format(Math.Abs(Publics.Products(prod_index).OpenUnits), "000")
            OpeningStockLabel.Text = FormatNumber(Val(OpeningStockLabel.Text), 2)

            ClosingStockLabel.Text = ""
            If Publics.Products(prod_index).CloseItems < 0 _
            Or Publics.Products(prod_index).CloseUnits < 0 Then
                ClosingStockLabel.Text = "-"
            End If
            ClosingStockLabel.Text = ClosingStockLabel.Text _
                & Math.Abs(Publics.Products(prod_index).CloseItems) & "." _
                & Format(Math.Abs(Publics.Products(prod_index).CloseUnits), "000")
            ClosingStockLabel.Text = FormatNumber(Val(ClosingStockLabel.Text), 2)
        Else
            ' Other products show items and units as two separate numbers joined by "&&".
            OpeningStockLabel.Text = CStr(Publics.Products(prod_index).OpenItems) _
                & "&&" & CStr(Publics.Products(prod_index).OpenUnits)
            ClosingStockLabel.Text = CStr(Publics.Products(prod_index).CloseItems) _
                & "&&" _
                & CStr(Publics.Products(prod_index).CloseUnits)

        End If
        LastCountLabel.Text = ""
        SellingPriceLabel.Text = Format(Publics.Products(prod_index).SellingPrice, "0.00")
        ' The selling price is hidden when Bar_ID is 0.
        If Publics.Bar_ID = 0 Then
            SellingPriceLabel.Visible = False
        Else
            SellingPriceLabel.Visible = True
        End If
        Publics.last_product_code = Publics.Products(prod_index).Code
        Publics.selected_prodcode = Publics.last_product_code
        Publics.last_product_description = Publics.Products(prod_index).Description
        Publics.last_product_sizedesc = Publics.Products(prod_index).SizeDesc
        Publics.last_item = Publics.prod_index
    End Sub

    ''' <summary>
    ''' Adds new_Items and new_Units, times new_items_multiplier, to the current product's closing
    ''' stock, then records the count. A result over 99999 in items or units is refused: the entry
    ''' is zeroed and the count ignored, with nothing written. On success, each multiple is written
    ''' as an audit line, the count file is written for a nonzero count, and an audit backup is
    ''' taken. new_Items and new_Units are reset at the end.
    ''' </summary>
    Public Sub Display_Product_Counts()
        Dim count_string As String
        Dim test_Items, test_Units, count, i As Integer, test_Assess, testA As Single

        ' The whole part of new_Items is used. For SizeNumber 1 products, the units are treated as
        ' thousandths of an item.
        test_Items = Fix(new_Items)
        test_Units = new_Units

        If (new_Items = 0) And (new_Units = 0) And show_zerocount_warning Then
            Beeper1.Beep()
            MsgBox("Warning" & vbNewLine & vbNewLine & _
                    "You entered a count of ZERO", MsgBoxStyle.Exclamation + _
                    MsgBoxStyle.OkOnly, "CalsaVex")
        End If
        ' For SizeNumber 1, stock is held as one decimal quantity. Example: closing 2 items and
        ' 500 units is 2.5. Adding 1 item and 250 units with multiplier 1 gives 3.75, stored as 3
        ' items and 750 units.
        If Products(prod_index).SizeNumber = 1 Then
            test_Assess = _
            Products(Publics.prod_index).CloseItems _
            + Products(Publics.prod_index).CloseUnits / 1000
            testA = test_Items + test_Units / 1000
            test_Assess = test_Assess + testA * new_items_multiplier
            If Fix(test_Assess) > 99999 Then  ' total may not exceed 99999
                MsgBox("This count would give a total of over " _
                    & CStr(99999) & " which is too high. Count ignored.", _
                     MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(Publics.prod_index).CloseItems = Fix(test_Assess)
            ' The fraction is taken from the absolute total and its sign is restored afterwards.
            ' Example: -1.25 gives CloseItems -1 and CloseUnits -250.
            i = CInt((Math.Abs(test_Assess) - Fix(Math.Abs(test_Assess))) * 1000)
            If test_Assess < 0 Then i = -i
            If Fix(i) > 99999 Then   ' units total may not exceed 99999
                MsgBox("This count would give a units total of over " _
                     & CStr(99999) & " which is too high. Count ignored.", _
                     MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(Publics.prod_index).CloseUnits = i
            LastCountLabel.Text = FormatNumber(testA * new_items_multiplier, 2)
            ClosingStockLabel.Text = FormatNumber(test_Assess, 2)
            ' The audit line has the form "  Description_quantity_SizeDesc_Code". The quantity is
            ' the count before multiplying, because the loop below writes one line per multiple.
            If testA >= 0 Then
                count_string = "  " & Products(Publics.prod_index).Description _
                                 & "_" & testA & "_" _
                                 & Products(Publics.prod_index).SizeDesc & "_" _
                                 & Products(Publics.prod_index).Code
            Else
                count_string = "  " & Products(Publics.prod_index).Description _
                               & "_-" & Math.Abs(testA) & "_" _
                               & Products(Publics.prod_index).SizeDesc & "_" _
                               & Products(Publics.prod_index).Code
            End If
            TechAuditTrailFile.write_TechAudit_Count(Products(Publics.prod_index).Code, new_items_multiplier, _
             testA)
        Else
            ' For other products, items and units are added separately with no carry between them.
            ' Example: closing 4 and 100 plus a count of 1 and 50 gives 5 and 150. Each total is
            ' checked against 99999 on its own.
            If Products(Publics.prod_index).CloseItems + test_Items * new_items_multiplier > 99999 Then
                MsgBox("This count would give a total of over " _
                       & CStr(99999) & " which is too high. Count ignored.", _
                       MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub

            End If
            If Products(Publics.prod_index).CloseUnits + test_Units * new_items_multiplier > 99999 Then
                MsgBox("This count would give a units total of over " _
                       & CStr(99999) & " which is too high. Count ignored.", _
                       MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If

            Products(Publics.prod_index).CloseItems = _
                Products(Publics.prod_index).CloseItems + test_Items * new_items_multiplier

            Products(Publics.prod_index).CloseUnits = _
             Products(Publics.prod_index).CloseUnits + test_Units * new_items_multiplier

            LastCountLabel.Text = CStr(test_Items * new_items_multiplier) & _
                "&&" & CStr(test_Units * new_items_multiplier)

            ClosingStockLabel.Text = CStr(Products(Publics.prod_index).CloseItems) _
                 & "&&" _
                & CStr(Products(Publics.prod_index).CloseUnits)
            count_string = "  " & Products(Publics.prod_index).Description _
                            & "_" & CStr(test_Items) & " & " & CStr(test_Units) _
                            & "_" & Products(Publics.prod_index).SizeDesc & "_" _
                            & Products(Publics.prod_index).Code

            TechAuditTrailFile.write_TechAudit_Count(Products(Publics.prod_index).Code, new_items_multiplier, _
             test_Items, test_Units)
        End If


        ' One audit line is written per multiple. A zero count is written only when zero-count
        ' warnings are switched on.
        For count = 1 To new_items_multiplier
            If (Not (new_Items = 0)) Or (Not (new_Units = 0)) Or show_zerocount_warning Then
                AuditTrailFile.write_AuditTrail_File(count_string)
            End If

        Next

        ' Live is set even for a zero count, so the product counts as touched.
        Products(Publics.prod_index).Live = True
        If new_Items > 0 Or new_Units > 0 Or show_zerocount_warning Then

            ' The counter shown by the Count button goes up by the multiplier for positive counts,
            ' and also for any count while zero-count warnings are on.
            Count_Since_Flag = Count_Since_Flag + new_items_multiplier
        End If
        ' The count file is rewritten only when the count is nonzero. The audit backup is taken
        ' either way.
        If Not (test_Items = 0) Or Not (test_Units = 0) Then
            CountFile.Write_Count_File(Publics.Bar_ID)
            copy_files_to_backup(Publics.outlet_id, "A"c, False)
        Else
            copy_files_to_backup(Publics.outlet_id, "A"c, False)
        End If
        ProductCode.Text = ""
        ProductCode.Focus()
        new_Items = 0
        new_Units = 0
    End Sub


    ''' <summary>
    ''' Shows outlet, bar and location in one label. The bar is left out when the outlet has a
    ''' single bar. When the three names together exceed 30 characters and there are several bars,
    ''' outlet and bar are cut to 10 characters each. Example: names of 15, 12 and 8 characters
    ''' total 35, so the first two are shortened.
    ''' </summary>
    Sub display_outlet_details()
        Dim Lstr As String, Bstr As String
        Lstr = outlet_name
        Bstr = Bar_Name
        If Len(outlet_name) + Len(Bar_Name) + Len(Location_Name) > 30 Then
            If num_bars > 1 Then
                Lstr = Strings.Left(Publics.outlet_name, 10)
                Bstr = Strings.Left(Publics.Bar_Name, 10)
            End If
        End If
        If num_bars = 1 Then
            OutletDetailsLabel.Text = Lstr & "   " & Location_Name
        Else

            OutletDetailsLabel.Text = Lstr & "    " & Bstr & "   " & Location_Name
        End If
        ProductCode.Text = ""
        ProductCode.Focus()
    End Sub

    ''' <summary>
    ''' Zeroes the closing items and units for indices 1 to 20000, a fixed bound independent of
    ''' num_products, so Products must reach index 20000.
    ''' </summary>
    Sub clear_arrays()
        Dim i As Integer
        For i = 1 To 20000
            Products(i).CloseItems = 0
            Products(i).CloseUnits = 0
        Next i
    End Sub

    Private Sub CountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountButton.Click
        ' The count flag is inserted first, then the number of counts since the last flag is
        ' shown.
        AuditTrailFile.insert_count_flag()
        MsgBox("Number of counts" & vbLf & vbLf & Publics.Count_Since_Flag, MsgBoxStyle.Information, "Count")
        ProductCode.Focus()
    End Sub

    Private Sub ZeroCountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroCountButton.Click
        ' Count_Since_Flag is set to -1 before the flag is inserted.
        Publics.Count_Since_Flag = -1
        AuditTrailFile.insert_count_flag()
        ProductCode.Focus()
    End Sub

    ''' <summary>
    ''' Acts on the current product or, failing that, on the last product code, looked up again.
    ''' Without either, the user is asked to pick a product.
    ''' </summary>
    Private Sub BarcodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarcodeButton.Click

        If Publics.prod_index <> 0 Then
            Dim c As New ChangeBarcode
            c.ShowDialog()
            c.Dispose()
            c = Nothing
        Else
            If Not (Publics.last_product_code.Trim() = "") Then

                Publics.prod_index = FindProducts.FindProduct(last_product_code)
                Dim c As New ChangeBarcode
                c.ShowDialog()
                c.Dispose()
                c = Nothing
            Else

                MsgBox("Select a product first", MsgBoxStyle.Exclamation, "Barcodes")
            End If

        End If
        ProductCode.Focus()

    End Sub

    Private Sub SellPriceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SellPriceButton.Click
        ' A zero prod_index, for example after the code box was cleared, is rebuilt from
        ' last_product_code before the price dialog is opened.
        If Publics.prod_index = 0 And Not (Publics.last_product_code.Trim() = "") Then
            Publics.prod_index = FindProducts.FindProduct(last_product_code)
        End If

        If Not Publics.prod_index = 0 Then

            Dim q As New ChangeSellingPrice
            LaserMain.ScannerEnabled = False
            q.ShowDialog()
            LaserMain.ScannerEnabled = True
            q.Dispose()
            q = Nothing
        Else

            MsgBox("Select a product first", MsgBoxStyle.Exclamation, "Selling Price")
        End If
        ProductCode.Focus()

    End Sub

    Private Sub AuditTrailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditTrailButton.Click
        Dim a As New AuditTrail
        LaserMain.ScannerEnabled = False
        a.ShowDialog()
        LaserMain.ScannerEnabled = True
        ProductCode.Focus()
        a.Dispose()
        a = Nothing

    End Sub

    ''' <summary>
    ''' The Keyboard dialog collects the search text into kb_entry and may change which search flag
    ''' is set. Description search is the default before it opens. The flags are read again
    ''' afterwards to choose between the Search form and the CountOrder form. A pick from either
    ''' comes back through selected_prodcode and is processed like a typed code.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        code_search = False
        desc_search = True
        bin_search = False
        sect_search = False
        sect_desc_search = False
        count_order_search = False
        TechAuditTrailFile.write_TechAuditTrail_File("Main Search button")
        search_prefix = ""
        kb_init_text = ""
        ' Search text entered on the keyboard form is limited to 30 characters.
        kb_max_length = 30
        searching = True
        Dim k As New Keyboard
        LaserMain.ScannerEnabled = False
        k.ShowDialog()
        k.Dispose()
        k = Nothing
        LaserMain.ScannerEnabled = True
        searching = False
        ProductCode.Focus()
        If code_search Or desc_search Or bin_search Or sect_search Or sect_desc_search Then
            search_prefix = kb_entry


            Dim s As New Search

            searchform = s

            s.ShowDialog()

            ProductCode.Focus()
            ProductCode.Text = ""
            ' prod_index is zeroed so that nothing stays selected if the search returns no pick.
            Publics.prod_index = 0
            ' see if a product was selected from the search form
            If Not (selected_prodcode = "") Then
                ProductCode.Text = selected_prodcode
                selected_prodcode = ""

                last_product_code = ProductCode.Text
                Process_ProdCode()
            End If

            s.Dispose()
            s = Nothing
        ElseIf count_order_search Then
            'search by count order
            Dim c As New CountOrder
            c.ShowDialog()
            ProductCode.Focus()
            ProductCode.Text = ""
            Publics.prod_index = 0
            ' see if a product was selected from the search form
            If Not (selected_prodcode = "") Then
                ProductCode.Text = selected_prodcode
                selected_prodcode = ""

                last_product_code = ProductCode.Text
                Process_ProdCode()
            End If
            c.Dispose()
            c = Nothing
        End If

    End Sub

    Private Sub LocationsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationsButton.Click
        Dim L As New Locations
        LaserMain.ScannerEnabled = False
        L.ShowDialog()
        LaserMain.ScannerEnabled = True
        ' The outlet label is refreshed because the location name may have changed in the dialog.
        display_outlet_details()
        L.Dispose()
        L = Nothing
    End Sub


    Private Sub UserFlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFlagButton.Click
        Dim a As New AddFlag
        LaserMain.ScannerEnabled = False
        a.ShowDialog()
        LaserMain.ScannerEnabled = True
        ProductCode.Focus()
        a.Dispose()
        a = Nothing

    End Sub

    Private Sub UncountedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UncountedButton.Click
        ' The same form lists uncounted or counted products, chosen by Uncounted_Products before
        ' it opens.
        Dim a As New CalsaVex.Uncounted

        Publics.Uncounted_Products = True
        LaserMain.ScannerEnabled = False
        a.ShowDialog()
        LaserMain.ScannerEnabled = True
        ProductCode.Focus()
        a.Dispose()
        a = Nothing


    End Sub

    Private Sub CountedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountedButton.Click
        Dim a As New CalsaVex.Uncounted

        Publics.Uncounted_Products = False
        LaserMain.ScannerEnabled = False
        a.ShowDialog()
        LaserMain.ScannerEnabled = True
        ProductCode.Focus()
        a.Dispose()
        a = Nothing

    End Sub

    Private Sub BarsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarsButton.Click
        Dim B As New BarsForm
        LaserMain.ScannerEnabled = False
        B.ShowDialog()
        LaserMain.ScannerEnabled = True
        ' After a bar change the product fields are cleared and the outlet label is redrawn with
        ' the new bar name.
        clear()
        display_outlet_details()
        ProductCode.Focus()
        B.Dispose()
        B = Nothing
    End Sub

    Private Sub AddProductButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddProductButton.Click
        Dim a As New AddProduct
        LaserMain.ScannerEnabled = False
        a.ShowDialog()
        LaserMain.ScannerEnabled = True
        ProductCode.Focus()
        a.Dispose()
        a = Nothing
    End Sub

    Private Sub OutletsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutletsButton.Click
        Dim a As New OutletsForm

        LaserMain.ScannerEnabled = False
        a.ShowDialog()
        a.Dispose()
        a = Nothing
        Application.DoEvents()
        ' reloadOutlet reloads the current outlet unless another one was picked. If loading fails
        ' with no outlet selected, the application exits.
        If reloadOutlet And selected_outlet_id = 0 Then selected_outlet_id = outlet_id
        If Not Load_Outlet() Then
            ' The application exits only when loading failed and no outlet was ever loaded. A
            ' failed reload keeps the earlier outlet.
            If outlet_id = 0 Then
                Application.Exit()
            End If
        End If
        LaserMain.ScannerEnabled = True
    End Sub

    ''' <summary>
    ''' Shared buffer that collects all text received on the serial port. It is appended to here and
    ''' not cleared by this form.
    ''' </summary>
    Public Shared serialInData As String
    Public scans As Integer
    Public memory As Integer

    Public Sub DataReceivedHandler1( _
                                ByVal sender As Object, _
                                ByVal e As SerialDataReceivedEventArgs)

        Dim sp As SerialPort = CType(sender, SerialPort)
        ' DataReceived runs on a thread-pool thread, not the UI thread, so this handler only
        ' appends to the buffer and does not touch controls.
        serialInData = serialInData & sp.ReadExisting()

    End Sub
    Public Shared opticWeights As Boolean
    Public Shared weights As Boolean
    Public port1 As SerialPort
    Public Shared scaleWeight As Integer
    ''' <summary>
    ''' Only digits and control keys such as backspace reach the barcode box. Whitespace is also
    ''' suppressed, which covers space and also Enter and Tab, since those are control characters as
    ''' well. Enter is still acted on in Barcode_KeyDown, which runs before this.
    ''' </summary>
    Private Sub Barcode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Barcode.KeyPress
        If Char.IsControl(e.KeyChar) = False Then '-- a control char needed for backspace/delete.
            If "0123456789".IndexOf(e.KeyChar) = -1 Then  '-- key is not accepted, so ignore it
                e.Handled = True
            End If

        End If

        If Char.IsWhiteSpace(e.KeyChar) Then
            e.Handled = True
        End If
        Barcode.Text = Barcode.Text.Trim

    End Sub

End Class
