' Runs the main stock-count screen of a handheld scanner app. It loads one outlet's configuration,
' product, count and audit files, then turns each laser scan or typed product code into a count
' added to that product's closing stock. Scans travel through LaserMain_GoodReadEvent or
' Barcode_KeyDown, then process_barcode and Process_ProdCode; typed codes go through
' ProductCode_KeyDown into Process_ProdCode. Counts end in Display_Product_Counts, which updates
' the shared Products array, the audit trails and the count file. Most working state (prod_index,
' bcfactor, new_Items, new_Units, last_product_code, selected_prodcode, outlet_id) is shared with
' other forms, so each modal dialog is opened with the laser disabled and the laser is re-enabled
' afterwards.
Imports System
Imports System.IO
Imports datalogic.datacapture

Public Class Main

    Inherits System.Windows.Forms.Form
    Dim response As Integer
    ''' <summary>
    ''' Set once the device authorisation check in Main_Load passes; Main_Activated finishes setup
    ''' only after that.
    ''' </summary>
    Dim CopyrightShown As Boolean
    ''' <summary>
    ''' Length a typed product code must reach before ProductCode_TextChanged records it;
    ''' GetReturnDigitsValue sets it after products load.
    ''' </summary>
    Dim ReturnDigits As Integer
    ''' <summary>
    ''' Battery percentage at the last warning. 0 means no warning yet, so check_battery warns on
    ''' the first reading below 98.
    ''' </summary>
    Dim last_battery_level As Integer
    ''' <summary>
    ''' When True, each scan or code adds one item or unit at once instead of opening a count
    ''' dialog; F4 toggles it.
    ''' </summary>
    Public singlescan As Boolean
    ''' <summary>
    ''' process_barcode reads this form's list selection when an unknown barcode is scanned, and
    ''' treats Nothing as no open search.
    ''' </summary>
    Public searchform As Search

    ''' <summary>
    ''' Created in Main_Load, where its good-read handler is attached with AddHandler rather than
    ''' through a Handles clause.
    ''' </summary>
    Friend WithEvents LaserMain As datalogic.datacapture.Laser

    ''' <summary>
    ''' Runs on every activation, but SettingUp is cleared on the first pass, so the product code
    ''' box is emptied only once after authorisation.
    ''' </summary>
    Private Sub Main_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If SettingUp And CopyrightShown Then
            SettingUp = False
            ProductCode.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Scanning stays off while Check_Exit may show prompts. With no outlet loaded (outlet_id 0)
    ''' the form closes without any check.
    ''' </summary>
    Private Sub Main_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.LaserMain.ScannerEnabled = False

        If outlet_id > 0 Then
            If Not (Check_Exit()) Then
                e.Cancel = True
            Else
                close_AuditTrail_File()
                close_TechAuditTrail_File()
                ' Leaving here keeps the last line from re-enabling a scanner that was just
                ' disposed.
                Me.LaserMain.Dispose()
                Exit Sub
            End If
        End If
        ' Reached when no outlet is loaded or the close was cancelled; in both cases scanning
        ' resumes.
        Me.LaserMain.ScannerEnabled = True
    End Sub
    Private Sub Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, which runs Main_Closing and its exit check.
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F4 Then
            ' F4 flips single-scan mode and the on-screen indicator label together.
            singlescan = Not singlescan
            singlescanlabel.Visible = Not singlescanlabel.Visible
        End If
    End Sub
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A runtime error shows its message and resumes at Error_Exit, leaving the form in
        ' whatever state it had reached.
        On Error GoTo Error_Handler
        Dim serialnumber As String

        SettingUp = True
        singlescan = False
        Me.Text = "CalsaVex Food 11.1b"
        ' Showing the form and pumping messages first puts the window on screen before the slower
        ' device, scanner and licence steps run.
        Me.Show()
        Application.DoEvents()
        serialnumber = ""


        ' The serial number is read first because Read_BinaryAuth_File checks the licence against
        ' it.
        Device1.GetSerialNumber(serialnumber)
        LaserMain = New datalogic.datacapture.Laser
        LaserMain.Init()
        AddHandler LaserMain.GoodReadEvent, AddressOf LaserMain_GoodReadEvent


        ' A failed check, or an outlet choice that leaves outlet_id at 0, kills the process
        ' outright instead of closing the form, so Main_Closing and its exit check never run.
        If Read_BinaryAuth_File(serialnumber) Then
            CopyrightShown = True
            Dim authform As New Security

            authform.ShowDialog()
            authform.Dispose()
            authform = Nothing

            Application.DoEvents()
            ' Passing Nothing runs the same outlet choice and Load_Outlet path as the Outlets
            ' button.
            OutletsButton_Click(Nothing, Nothing)
            If outlet_id = 0 Then
                Process.GetCurrentProcess().Kill()
            End If
        Else
            Process.GetCurrentProcess().Kill()
        End If
Error_Exit:
        Exit Sub
Error_Handler:
        MsgBox(Err.Description) : Resume Error_Exit : Resume Next

    End Sub
    ''' <summary>
    ''' Makes selected_outlet_id the current outlet. It builds the outlet's file paths, then reads
    ''' config, products, audit and count files in that order, and resets the per-product display
    ''' state. The only False return is the early exit when no outlet is selected. Every other path,
    ''' including errors, goes through Error_Exit, which restarts the scanner and enables the
    ''' counting buttons only when loading finished.
    ''' </summary>
    Private Function Load_Outlet() As Boolean
        On Error GoTo Error_Handler
        Dim comp_exists As Boolean
        Dim loaded As Boolean
        loaded = False
        If selected_outlet_id = 0 Then Exit Function 'Can happen if Process_ProductCodes is called
        ' OutletsButton_Click reads reloadOutlet before calling this, so it is reset here for the
        ' next outlet choice.
        reloadOutlet = False
        Bar_ID = 1
        outlet_id = selected_outlet_id
        ' For outlet 7 the directory is \out7, giving paths such as \food\out7\hf_audit.txt.
        outlet_dir = "\out" & outlet_id
        Audit_Trail_File = "\food" & outlet_dir & "\hf_audit.txt"
        Tech_Audit_Trail_File = "\food" & outlet_dir & "\hf_tech_audit.txt"
        Changes_File = "\food" & outlet_dir & "\hf_change.txt"
        Config_File = "\food" & outlet_dir & "\hf_config.txt"
        Temp_Config_File = "\food" & outlet_dir & "\hf_contmp.txt"
        flag_file = "\food" & outlet_dir & "\fflag.txt"


        ' Bar_ID is fixed at 1 before the config read. The config supplies num_bars, and only a
        ' single-bar outlet shows the Add Product button.
        If Read_Config_File(Bar_ID) Then
            If num_bars = 1 Then
                AddProductButton.Visible = True
            Else
                AddProductButton.Visible = False
            End If

            ' Red status text and a wait cursor, flushed with DoEvents, show progress while the
            ' products file loads.
            Me.Barcode.ForeColor = Color.Red
            Me.Barcode.Text = "Reading products ..."
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            If read_Products_File() Then
                Me.Barcode.ForeColor = Color.Black
                Me.Barcode.Text = ""
                comp_exists = False
                Cursor.Current = Cursors.Default

                ' An existing count or audit file means a count is already under way, so the user
                ' is told it continues rather than restarts.
                If File.Exists(Count_File) Or File.Exists(Audit_Trail_File) Then
                    comp_exists = False

                    Beeper1.Beep()
                    MsgBox("Continuing the count", MsgBoxStyle.Information, "Continue")
                End If

                ' The flag file and both backup copies are made before the audit files are opened.
                create_flag_file()
                copy_files_to_backup(selected_outlet_id, "S"c, True)
                copy_files_to_backup(selected_outlet_id, "A"c, True)

                ' The audit trail must open before anything is written to it. The first lines
                ' record outlet, bar and location, with a day-month-time stamp.
                If open_AuditTrail_File(comp_exists) Then
                    open_TechAuditTrail_File(comp_exists)
                    write_AuditTrail_File(Outlet_Name & ", " & Bar_Name & ", " & Location_Name)
                    write_AuditTrail_File("Change Loc - " & Location_ID & " - " & Location_Name & " - " _
                                       & Format(Now(), "d MMM H:mm"))
                    ' Sections, return digits and the opening-stock check all depend on the
                    ' products and counts read above.
                    If Read_Count_File(Bar_ID, comp_exists) Then
                        read_sections_file()
                        GetReturnDigitsValue()
                        check_open_trans()
                        display_outlet_details()
                        loaded = True

                        Description.Text = ""
                        Me.Barcode.Text = ""
                        OpeningStockLabel.Text = ""
                        ClosingStockLabel.Text = ""
                        LastCountLabel.Text = ""
                        SizeDescLabel.Text = ""
                        UnitsLabel.Text = ""
                        last_product_code = ""
                        last_product_description = ""
                        last_product_sizedesc = ""
                        selected_prodcode = ""
                        ' Counters restart for the newly loaded outlet: Flag_Count at 1,
                        ' Count_Since_Flag at 0, and no product selected.
                        CountsMade = False
                        Flag_Count = 1
                        Count_Since_Flag = 0
                        prod_index = 0
                    End If
                End If
            Else
                ' A failed products read leaves loaded False, so the buttons below are disabled.
                Me.Barcode.Text = "Select another outlet"
            End If
        End If
' Shared by success, failure and the error handler, so the cursor is restored and the scanner
' restarted in every case.
Error_Exit:
        Cursor.Current = Cursors.Default
        Me.Refresh()
        SellingPriceLabel.TextAlign = ContentAlignment.TopLeft
        LaserMain.ScannerEnabled = True
        LaserMain.Init()

        Load_Outlet = True
        If loaded Then
            SearchButton.Enabled = True
            AuditTrailButton.Enabled = True
            LocationsButton.Enabled = True
            AddProductButton.Enabled = True
            UncountedButton.Enabled = True
            UserFlagButton.Enabled = True
            CountButton.Enabled = True
            ZeroCountButton.Enabled = True
            CountedButton.Enabled = True
        Else
            Me.Barcode.Text = ""
            SearchButton.Enabled = False
            AuditTrailButton.Enabled = False
            LocationsButton.Enabled = False
            AddProductButton.Enabled = False
            UncountedButton.Enabled = False
            UserFlagButton.Enabled = False
            CountButton.Enabled = False
            ZeroCountButton.Enabled = False
            CountedButton.Enabled = False
        End If

        Exit Function
Error_Handler:
        MsgBox(Err.Description) : Resume Error_Exit : Resume Next

    End Function

    'Laser event - single scan mode may be used to scan in total outlet product lines at Flag
    Sub LaserMain_GoodReadEvent(ByVal sender As ScannerEngine)
        ' Clearing the box first means a previous code is not left showing.
        Dim scanned_code As String
        Dim pos As Integer
        Me.Barcode.Text = ""

        scanned_code = LaserMain.BarcodeDataAsText

        ' Only text before the first carriage return is kept. "12345" followed by CR gives pos 6
        ' and keeps "12345". A CR in the first position gives pos 1, and the text is left whole.
        pos = InStr(scanned_code, Chr(13))
        If pos > 1 Then scanned_code = Microsoft.VisualBasic.Left(scanned_code, pos - 1)

        Me.Barcode.Text = scanned_code
        ' Every scan is logged to the technical audit trail, tagged by mode, before any lookup.
        If singlescan Then
            write_TechAuditTrail_File("Singlescan " & scanned_code)
        Else
            write_TechAuditTrail_File("Scan " & scanned_code)
        End If

        ' Codes over 20 characters are rejected without a lookup.
        If Len(Me.Barcode.Text) > 20 Then
            MsgBox("Barcode too long", MsgBoxStyle.Exclamation, "Scan")
        Else
            prod_index = 0
            process_barcode()
        End If
        ' The factor set by GetBCFactor is dropped once the scan is handled, so a following typed
        ' code counts at factor 1.
        bcfactor = 1
    End Sub

    ''' <summary>
    ''' Enter processes the barcode box; Barcode_KeyPress already limits typing there to digits.
    ''' </summary>
    Private Sub Barcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Barcode.KeyDown
        Me.Barcode.Text = Me.Barcode.Text.Trim()

        If e.KeyCode = Keys.Enter Then
            If Len(Me.Barcode.Text) > 20 Then
                MsgBox("Barcode too long", MsgBoxStyle.Exclamation, "Scan")
            Else
                If Me.Barcode.Text.Length > 0 Then
                    prod_index = 0
                    process_barcode()
                End If

                ' Enter is marked handled whether or not the box was empty.
                e.Handled = True
                Me.Barcode.Text = Me.Barcode.Text.Trim()
            End If
        End If
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub
    ''' <summary>
    ''' Looks up the barcode. On a match, it makes that product the last product and takes the
    ''' quantity factor GetBCFactor gives for this barcode. It then puts the product code in the box
    ''' and counts through Process_ProdCode. selected_prodcode is emptied before and after so
    ''' neither a Search hand-off nor a stray Enter re-processes a code.
    ''' </summary>
    Private Sub process_barcode()
        Dim cancel As Boolean
        Dim code As Integer
        Dim index As Boolean


        selected_prodcode = "" 'prevents re-entry to Search
        prod_index = FindBarcode(Me.Barcode.Text)

        ' A nonzero index counts as a match.
        If prod_index Then
            last_product_code = Products(prod_index).Code
            last_product_description = Products(prod_index).Description
            last_product_sizedesc = Products(prod_index).SizeDesc
            bcfactor = GetBCFactor(prod_index, Barcode.Text)
            ProductCode.Text = Products(prod_index).Code
            last_item = prod_index
            Process_ProdCode()
        Else
            ' Four beeps 100 ms apart mark an unknown barcode.
            Beep()
            Threading.Thread.Sleep(100)
            Beep()
            Threading.Thread.Sleep(100)
            Beep()
            Threading.Thread.Sleep(100)
            Beep()

            cancel = True
            ' If a Search form's list has focus, its highlighted product becomes the last product
            ' before the unknown-barcode dialog opens. SelectedIndex is zero-based, hence the +1
            ' into p_index.
            If searchform Is Nothing Then
                index = False
            Else
                If searchform.Search_List.Focused Then
                    index = True
                    code = searchform.p_index(searchform.Search_List.SelectedIndex + 1)

                    last_product_code = Products(code).Code
                    last_product_description = Products(code).Description
                    last_product_sizedesc = Products(code).SizeDesc

                    last_item = code
                End If

            End If

            ' The barcode is handed over through the form's field before the modal dialog opens.
            UnknownBarcodeForm.barcode = Barcode.Text
            UnknownBarcodeForm.ShowDialog()
        End If
        selected_prodcode = "" 'prevents unwanted Enter key
    End Sub
    ''' <summary>
    ''' Records a typed code as the last product code once it reaches ReturnDigits characters
    ''' without a trailing dot, and only when no search selection is pending. With ReturnDigits 5,
    ''' "AB123" is recorded but "AB12." is not.
    ''' </summary>
    Private Sub ProductCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProductCode.TextChanged
        'called also after scanner has entered product code and appended a carriage return
        If (selected_prodcode = "") AndAlso (Len(ProductCode.Text) = ReturnDigits) AndAlso (Not (Microsoft.VisualBasic.Right(ProductCode.Text, 1) = ".")) Then
            last_product_code = ProductCode.Text
        End If
    End Sub
    ''' <summary>
    ''' Enter processes the code, F1 or the period key starts a code search, F2 starts a description
    ''' search, and Escape does nothing here.
    ''' </summary>
    Private Sub ProductCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProductCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' CR and LF are stripped so a scanner-appended return cannot reach Process_ProdCode.
            ProductCode.Text = ProductCode.Text.Trim.Replace(Chr(13), "").Replace(Chr(10), "").Replace(Chr(13) & Chr(10), "")
            ' Enter on an empty box repeats the last product code, so the same product can be
            ' counted again.
            If ProductCode.Text = "" Then ProductCode.Text = last_product_code

            If ProductCode.Text <> "" Then
                If Not (ProductCode.Text = last_product_code) Then
                    'input is from either a CODE, directly input by the user, but not Enter from the last CODE so nullify the BARCODE factor
                    'also from scanner which merely provides a CODE

                    Barcode.Text = ""
                    bcfactor = 1
                End If

                last_product_code = ProductCode.Text
                Process_ProdCode()
            End If
        Else
            If e.KeyCode = Keys.Escape Then
                'Nothing
            Else
                ' Search modes are cleared on every key other than Enter and Escape, so only F1,
                ' period or F2 leaves one set.
                code_search = False
                desc_search = False
                sect_search = False
                search_prefix = ""


                If e.KeyCode = Keys.F1 Or e.KeyCode = Keys.OemPeriod Then
                    code_search = True
                ElseIf e.KeyCode = Keys.F2 Then
                    desc_search = True
                End If

                If code_search Or desc_search Then
                    ' Taking Left with the full length keeps the whole text, uppercased, as the
                    ' search prefix.
                    search_prefix = UCase(Microsoft.VisualBasic.Left(ProductCode.Text, Len(ProductCode.Text)))
                    write_TechAuditTrail_File("Main " & search_prefix & " " & e.KeyCode)

                    Dim search_dialog As New Search
                    search_dialog.ShowDialog()
                    search_dialog.Dispose()
                    search_dialog = Nothing
                    Me.Refresh()
                    Me.Focus()
                    ProductCode.Focus()
                    ' The box is cleared, then refilled only if Search set selected_prodcode,
                    ' which is emptied before the code is processed.
                    ProductCode.Text = ""
                    If selected_prodcode <> "" Then
                        ProductCode.Text = selected_prodcode
                        selected_prodcode = ""
                        last_product_code = ProductCode.Text
                        Process_ProdCode()
                    End If
                End If

            End If

        End If
    End Sub 'enter text OR scanner is used to enter whole code with trailing carriage return


    ''' <summary>
    ''' Validates the code in ProductCode, finds the product and adds a count. After uppercasing,
    ''' only A-Z and 0-9 pass; a carriage return ends the check early, so characters after it are
    ''' not examined. In single-scan mode the count is worked out here. Otherwise the ItemsUnits or
    ''' Packs dialog collects it, and count_added shows afterwards whether anything was counted.
    ''' </summary>
    Private Sub Process_ProdCode()
        Dim flag As Boolean
        Dim cCount As Integer
        Dim [cChar] As String
        Dim prod_code As String
        Dim count_form As Form

        flag = True
        cCount = 1
        prod_code = UCase(ProductCode.Text)

        Do While cCount <= Len(prod_code) And flag
            [cChar] = Microsoft.VisualBasic.Mid(prod_code, cCount, 1)
            ' Setting cCount to the length, then adding one below, ends the loop at the CR.
            If Asc([cChar]) = 13 Then
                cCount = Len(prod_code)
            ElseIf ([cChar] >= "0" And [cChar] <= "9") Or ([cChar] >= "A" And [cChar] <= "Z") Then
                'flag = True
            Else
                flag = False
            End If
            cCount = cCount + 1
        Loop
        If flag Then
            prod_index = FindProduct(prod_code)
            If prod_index Then
                Display_Product_Info()
                count_added = False
                If singlescan Then
                    ' With factor 1, a size-1 product gets one item and any other size gets one
                    ' unit. With a factor, size 1 gets the factor as items. Other sizes get the
                    ' whole part as items and the fractional part times the size as units: size 12
                    ' and factor 2.5 give 2 items and CInt(12 × 0.5) = 6 units.
                    new_items_multiplier = 1
                    If bcfactor <> 1 Then
                        If Products(prod_index).SizeNumber = 1 Then
                            new_Items = CInt(1 * bcfactor)
                            new_Units = 0
                        Else
                            new_Units = CInt(Products(prod_index).SizeNumber * (bcfactor - Math.Floor(bcfactor)))
                            new_Items = CInt(1 * Math.Floor(bcfactor))
                        End If
                    Else
                        If Products(prod_index).SizeNumber = 1 Then
                            new_Items = 1
                            new_Units = 0
                        Else
                            new_Units = 1
                            new_Items = 0
                        End If
                    End If

                    ' The current location is marked as counted before the count is applied.
                    LocationCounts(Location_ID) = True
                    count_added = True
                    CountsMade = True

                    Display_Product_Counts()
                Else
                    ' The scanner is off during the count dialog and is restarted with Init before
                    ' being re-enabled.
                    LaserMain.ScannerEnabled = False
                    ' Factor 1 uses the items-and-units dialog; any other factor uses the packs
                    ' dialog.
                    If bcfactor = 1 Then
                        count_form = New ItemsUnits
                    Else
                        count_form = New Packs
                    End If
                    count_form.ShowDialog()
                    LaserMain.Init()
                    LaserMain.ScannerEnabled = True
                    ProductCode.Focus()
                    ' count_added was reset before the dialog; if it is still False nothing was
                    ' counted, and the code box is cleared.
                    If count_added Then
                        Display_Product_Counts()
                    Else
                        ProductCode.Text = ""
                    End If

                    count_form.Dispose()
                    count_form = Nothing
                End If
            Else
                Beep()
                MsgBox("Product not found - " & prod_code, MsgBoxStyle.OkOnly, "CalsaVex Food")
                ProductCode.Focus()
                clear()
                last_product_code = ""

            End If

        Else
            Beep()
            MsgBox("Product Code must be letters or digits only." & vbCrLf & vbCrLf & "You entered " & prod_code, MsgBoxStyle.OkOnly, "CalsaVex Food")
            ProductCode.Focus()
            clear()
            last_product_code = ""
        End If
    End Sub

    'Used from Search to select a line
    Public Sub Process_ProdCode(ByVal code As String)
        ' Entry point for Search. It runs the same character check but without uppercasing. On a
        ' match it shows the product and runs Display_Product_Counts with whatever new_Items and
        ' new_Units already hold, without opening a count dialog. A valid but unmatched code does
        ' nothing.
        Dim flag As Boolean
        Dim cCount As Integer
        Dim [cChar] As String
        Dim prod_code As String

        flag = True
        cCount = 1
        prod_code = code

        Do While cCount <= Len(prod_code) And flag
            [cChar] = Microsoft.VisualBasic.Mid(prod_code, cCount, 1)
            If Asc([cChar]) = 13 Then
                cCount = Len(prod_code)
            ElseIf ([cChar] >= "0" And [cChar] <= "9") Or ([cChar] >= "A" And [cChar] <= "Z") Then
                'flag = True
            Else
                flag = False
            End If
            cCount = cCount + 1
        Loop
        If flag Then
            prod_index = FindProduct(prod_code)
            If prod_index Then

                Display_Product_Info()
                Display_Product_Counts()
                ProductCode.Focus()
            End If
        Else
            Beep()
            MsgBox("Product not found - " & prod_code, MsgBoxStyle.OkOnly, "CalsaVex Food")
            ProductCode.Focus()
        End If
    End Sub

    Private Sub GetReturnDigitsValue()
        ' The presence of a dot in the product code at position ReturnDigits indicates
        ' whether the laser scanned in the whole code or return was pressed after a
        ' partial display - normally ReturnDigits will be 5, but could be less if there
        ' is no product code < 5 digits long

        Dim max_digits As Integer
        Dim num_digs As Integer
        Dim i As Integer
        On Error GoTo Error_Handler
        ' Starts at 5 and falls to the longest code length if every code is shorter: a longest
        ' code of 4 gives 4. With no products the loop is skipped and the value becomes 0.
        ReturnDigits = 5

        For i = 1 To num_products
            num_digs = Len(Products(i).Code)
            If num_digs > max_digits Then
                max_digits = num_digs
            End If
        Next

        If max_digits < ReturnDigits Then
            ReturnDigits = max_digits
        End If
Error_Exit:
        Exit Sub
Error_Handler:
        MsgBox(Err.Description) : Resume Error_Exit : Resume Next
    End Sub
    ''' <summary>
    ''' Checks that the outlet's products file exists; outlet 7 checks \foodout7\hf_products1.txt.
    ''' When it is absent, a message is shown and the result stays False.
    ''' </summary>
    Private Function check_outlet_data(ByVal outid As Long) As Boolean
        On Error GoTo Error_Handler
        If File.Exists("\foodout" & outid & "\hf_products1.txt") Then
            check_outlet_data = True
        Else
            MsgBox("No data for Outlet " & outid, MsgBoxStyle.OkOnly, "CalsaVex Food")
        End If
Error_Exit:
        Exit Function
Error_Handler:
        MsgBox(Err.Description) : Resume Error_Exit : Resume Next
    End Function
    ''' <summary>
    ''' Warns when no product has nonzero opening items or units. Setting i to num_products ends the
    ''' loop after the first product that has stock.
    ''' </summary>
    Private Overloads Function check_open_trans() As Integer
        On Error GoTo Error_Handler
        Dim flag As Boolean
        Dim i As Integer

        For i = 1 To num_products
            If (Products(i).OpenItems <> 0) Or (Products(i).OpenUnits <> 0) Then
                flag = True
                i = num_products
            End If
        Next

        If Not (flag) Then
            MsgBox("Warning - there are no opening stocks", MsgBoxStyle.OkOnly, "CalsaVex Food")
        End If
Error_Exit:
        Exit Function
Error_Handler:
        MsgBox(Err.Description) : Resume Error_Exit : Resume Next
    End Function
    ''' <summary>
    ''' Shows a product's description, size and stocks, and makes it the last product. For size 1,
    ''' units are thousandths of an item: OpenItems 3 with OpenUnits 250 builds "3.250", shown as
    ''' 3.25. The sign goes in front, so -2 items gives "-2.000", shown as -2.00. Other sizes show
    ''' items and units separately, joined by "&amp;&amp;".
    ''' </summary>
    Public Sub Display_Product_Info()
        Description.Text = Products(prod_index).Description
        SizeDescLabel.Text = Products(prod_index).SizeDesc

        If Products(prod_index).SizeNumber = 1 Then
            OpeningStockLabel.Text = ""

            If Products(prod_index).OpenItems < 0 Or Products(prod_index).OpenUnits < 0 Then
                OpeningStockLabel.Text = "-"
            End If

            OpeningStockLabel.Text = OpeningStockLabel.Text & Math.Abs(Products(prod_index).OpenItems) & "." & Format(Products(prod_index).OpenUnits, "000")
            OpeningStockLabel.Text = FormatNumber(Val(OpeningStockLabel.Text), 2)

            ClosingStockLabel.Text = ""
            If Products(prod_index).CloseItems < 0 Or Products(prod_index).CloseUnits < 0 Then
                ClosingStockLabel.Text = "-"
            End If
            ClosingStockLabel.Text = ClosingStockLabel.Text & Math.Abs(Products(prod_index).CloseItems) & "." & Format(Products(prod_index).CloseUnits, "000")
            ClosingStockLabel.Text = FormatNumber(Val(ClosingStockLabel.Text), 2)
        Else
            OpeningStockLabel.Text = Products(prod_index).OpenItems & "&&" & Products(prod_index).OpenUnits
            ClosingStockLabel.Text = Products(prod_index).CloseItems & "&&" & Products(prod_index).CloseUnits
        End If

        LastCountLabel.Text = ""
        ' Selling price is hidden when Bar_ID is 0.
        If Bar_ID = 0 Then
            SellingPriceLabel.Visible = False
        Else
            SellingPriceLabel.Visible = True
        End If

        last_product_code = Products(prod_index).Code
        last_product_description = Products(prod_index).Description
        last_product_sizedesc = Products(prod_index).SizeDesc
        last_item = prod_index

    End Sub
    ''' <summary>
    ''' Adds new_Items and new_Units, times new_items_multiplier, to the product's closing stock and
    ''' rejects any total over 99999. It then writes the audit trail, technical audit, count file
    ''' and backup. The entry box and pending counts are cleared before every return, including a
    ''' rejection.
    ''' </summary>
    Public Sub Display_Product_Counts()
        Dim auditline As String
        Dim i As Integer
        Dim newitems As Integer = Fix(new_Items)
        Dim newunits As Integer = new_Units

        If ((new_Items = 0) And (new_Units = 0)) And (show_zerocount_warning) Then
            Beeper1.Beep()
            MsgBox("Warning" & vbCrLf & vbCrLf & "You entered a count of ZERO", MsgBoxStyle.Exclamation, "CalsaVex Food")
        End If

        ' Size 1 merges items and thousandths into one number. Closing stock of 4 items 500 units
        ' is 4.5, and a count of 1 item 250 units is 1.25. With multiplier 1 the total 5.75 is
        ' stored as 5 items and 750 units; CInt rounds away single-precision error such as 749.99.
        If Products(prod_index).SizeNumber = 1 Then
            Dim newstk As Single = (Products(prod_index).CloseItems + (Products(prod_index).CloseUnits / 1000))
            Dim newcount As Single = (newitems + (newunits / 1000))

            newstk = newstk + (newcount * new_items_multiplier)

            If Fix(newstk) > 99999 Then
                MsgBox("This count would give a total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If

            Products(prod_index).CloseItems = CInt(Fix(newstk))
            ' Units come from the absolute fraction and then take the total's sign, so -1.25
            ' stores -1 item and -250 units.
            Dim u As Integer = CInt((Math.Abs(newstk) - Fix(Math.Abs(newstk))) * 1000)
            If newstk < 0.0 Then
                u = -u
            End If
            If Fix(u) > 99999 Then
                MsgBox("This count would give a units total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If
            Products(prod_index).CloseUnits = u

            LastCountLabel.Text = FormatNumber((newcount * new_items_multiplier), 2)
            ClosingStockLabel.Text = FormatNumber(newstk, 2)

            If newcount >= 0.0 Then
                auditline = "  " & Products(prod_index).Description & "_" & newcount & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            Else
                auditline = "  " & Products(prod_index).Description & "_-" & Math.Abs(newcount) & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code
            End If

            write_TechAudit_Count(Products(prod_index).Code, new_items_multiplier, newcount)

        Else
            ' For other sizes, items and units are checked and added separately, with no carrying
            ' between them.
            If (Products(prod_index).CloseItems + (newitems * new_items_multiplier)) > 99999 Then
                MsgBox("This count would give a total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If

            If (Products(prod_index).CloseUnits + (newunits * new_items_multiplier)) > 99999 Then
                MsgBox("This count would give a units total of over " & 99999 & " which is too high. Count ignored.", MsgBoxStyle.Exclamation, "Illegal count")
                ProductCode.Text = ""
                ProductCode.Focus()
                new_Items = 0
                new_Units = 0
                Exit Sub
            End If

            Products(prod_index).CloseItems = Products(prod_index).CloseItems + (newitems * new_items_multiplier)
            Products(prod_index).CloseUnits = Products(prod_index).CloseUnits + (newunits * new_items_multiplier)

            LastCountLabel.Text = newitems * new_items_multiplier & "&&" & newunits * new_items_multiplier

            ClosingStockLabel.Text = Products(prod_index).CloseItems & "&&" & Products(prod_index).CloseUnits

            auditline = "  " & Products(prod_index).Description & "_" & newitems & " & " & newunits & "_" & Products(prod_index).SizeDesc & "_" & Products(prod_index).Code

            write_TechAudit_Count(Products(prod_index).Code, new_items_multiplier, newitems, newunits)
        End If
        ' The audit line is written once per multiplier. A zero count is skipped when zero-count
        ' warnings are off.
        For i = 1 To new_items_multiplier
            If Not ((new_Items = 0) And (new_Units = 0) And (Not (show_zerocount_warning))) Then
                write_AuditTrail_File(auditline)
            End If
        Next
        Products(prod_index).Live = True

        ' Count_Since_Flag grows by the multiplier for a positive count, or for any count when
        ' zero-count warnings are on.
        If (new_Items > 0) Or (new_Units > 0) Or show_zerocount_warning Then
            Count_Since_Flag = Count_Since_Flag + new_items_multiplier
        End If

        ' The count file is rewritten only for a nonzero count; the backup copy is made either
        ' way.
        If (newitems <> 0) Or (newunits <> 0) Then
            Write_Count_File(Bar_ID)
            copy_files_to_backup(outlet_id, "A"c, False)
        Else 'zeroing
            copy_files_to_backup(outlet_id, "A"c, False)
        End If

        ProductCode.Text = ""
        ProductCode.Focus()
        new_Items = 0
        new_Units = 0
    End Sub
    ''' <summary>
    ''' When the outlet, bar and location names together exceed 30 characters and there are several
    ''' bars, the outlet and bar names are cut to 10 characters each; lengths 15 + 12 + 8 = 35
    ''' trigger the cut. A single-bar outlet shows no bar name.
    ''' </summary>
    Public Sub display_outlet_details()
        'displays outlet name, bar name, loc name

        Dim outletname As String = Outlet_Name
        Dim barname As String = Bar_Name
        If (Len(Outlet_Name) + Len(Bar_Name) + Len(Location_Name)) > 30 Then
            If num_bars > 1 Then
                outletname = Microsoft.VisualBasic.Left(Outlet_Name, 10)
                barname = Microsoft.VisualBasic.Left(Bar_Name, 10)
            End If
        End If

        If num_bars = 1 Then
            OutletDetailsLabel.Text = outletname & "   " & Location_Name
        Else
            OutletDetailsLabel.Text = outletname & "    " & barname & "   " & Location_Name
        End If
        ProductCode.Text = ""
        ProductCode.Focus()

    End Sub
    ''' <summary>
    ''' Zeroes closing stock for indices 1 to 20000, so Products must hold at least that many
    ''' entries.
    ''' </summary>
    Public Sub clear_arrays()
        'Resets the counts for REOPENING
        Dim i As Integer

        For i = 1 To 20000
            Products(i).CloseItems = 0
            Products(i).CloseUnits = 0
        Next i

    End Sub
    Private Sub CountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountButton.Click
        insert_count_flag()

        ' Reports Count_Since_Flag as it stands after the flag is inserted.
        MsgBox("Number of counts" & vbLf & vbLf & Count_Since_Flag, MsgBoxStyle.Information, "Count")
        ProductCode.Focus()
    End Sub
    Private Sub ZeroCountButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroCountButton.Click
        'inserts a separate flag count
        Count_Since_Flag = -1
        insert_count_flag()
        ProductCode.Focus()
    End Sub
    ''' <summary>
    ''' Opens the barcode editor for the current product. When prod_index is 0, the product is first
    ''' looked up from last_product_code.
    ''' </summary>
    Private Sub BarcodeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarcodeButton.Click
        Dim barcode_form As ChangeBarcode = Nothing

        If Not prod_index = 0 Then
            barcode_form = New ChangeBarcode
            barcode_form.ShowDialog()
            barcode_form.Dispose()
            barcode_form = Nothing
        ElseIf Not (last_product_code.Trim = "") Then
            prod_index = FindProduct(last_product_code)

            barcode_form = New ChangeBarcode
            barcode_form.ShowDialog()
            barcode_form.Dispose()
            barcode_form = Nothing
        Else
            'select a product first!
            MsgBox("Select a product first", MsgBoxStyle.Exclamation, "Barcodes")
        End If
        ProductCode.Focus()
    End Sub
    Public Sub clear()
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
    Private Sub AuditTrailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuditTrailButton.Click
        Dim audittrailform As New AuditTrail

        Me.LaserMain.ScannerEnabled = False
        audittrailform.ShowDialog()
        audittrailform.Dispose()
        audittrailform = Nothing
        Me.LaserMain.ScannerEnabled = True
        ProductCode.Focus()
    End Sub
    ''' <summary>
    ''' Warns first below 98%, then only after a drop of more than 2 points from the last warned
    ''' level: after a warning at 90, 88 is silent and 87 warns. Below 20% a backup copy is also
    ''' made.
    ''' </summary>
    Private Sub check_battery()
        Dim plugged As Boolean
        Dim level As Integer

        BatteryMonitor1.GetBatteryLevel(level, plugged)

        If (level < 98) AndAlso ((last_battery_level = 0) Or (level < (last_battery_level - 2))) Then
            Beeper1.Beep()
            MsgBox(level & "%" & vbCrLf & vbCrLf & "Battery level is below " & 98 & "%", MsgBoxStyle.Information, "Battery")
            last_battery_level = level
            If level < 20 Then
                copy_files_to_backup(outlet_id, "A"c, False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Restores prod_index from the last code, then takes search text from the on-screen keyboard,
    ''' limited to 30 characters. The keyboard may change the search-mode flags. If any flag is
    ''' still set, kb_entry becomes the prefix and Search runs. prod_index is reset before the
    ''' selected code is processed.
    ''' </summary>
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        'ASSIGN TO DESCRIPTION (BUT ALSO SECTION) AND ACCEPT FROM SEARCH SECTION
        If (prod_index = 0) And Not (last_product_code = "") Then
            prod_index = FindProduct(last_product_code)
        End If

        code_search = False
        desc_search = True
        sect_search = False
        write_TechAuditTrail_File("Main Search button")

        search_prefix = ""
        kb_init_text = ""
        kb_max_length = 30

        Dim keyboard_form As New Keyboard
        ' searching is True, and the scanner off, only while the keyboard is open.
        searching = True
        LaserMain.ScannerEnabled = False

        keyboard_form.ShowDialog()
        keyboard_form.Dispose()
        keyboard_form = Nothing

        LaserMain.ScannerEnabled = True
        searching = False
        ProductCode.Focus()

        If (code_search) Or (desc_search) Or (sect_search) Or (sect_desc_search) Then
            search_prefix = kb_entry

            Dim search_dialog As New Search
            search_dialog.ShowDialog()
            search_dialog.Dispose()
            search_dialog = Nothing
            ProductCode.Focus()

            ProductCode.Text = ""
            prod_index = 0

            If Not (selected_prodcode = "") Then
                ProductCode.Text = selected_prodcode
                selected_prodcode = ""
                last_product_code = ProductCode.Text
                Process_ProdCode()
            End If
        End If
    End Sub
    Private Sub LocationsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationsButton.Click
        Dim locationform As Locations

        locationform = New Locations
        Me.LaserMain.ScannerEnabled = False
        locationform.ShowDialog()
        locationform.Dispose()
        locationform = Nothing
        Me.LaserMain.ScannerEnabled = True

        ' The header is redrawn so it shows any location chosen in the dialog.
        display_outlet_details()
    End Sub
    Private Sub UserFlagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFlagButton.Click
        Dim flagform As AddFlag

        flagform = New AddFlag
        Me.LaserMain.ScannerEnabled = False
        flagform.ShowDialog()
        flagform.Dispose()
        flagform = Nothing
        Me.LaserMain.ScannerEnabled = True
        ProductCode.Focus()
    End Sub
    Private Sub UncountedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UncountedButton.Click
        Dim uncountedform As Uncounted

        uncountedform = New Uncounted
        ' The same Uncounted form serves both buttons, told apart by Uncounted_Products: True
        ' here, False in CountedButton_Click.
        Uncounted_Products = True
        Me.LaserMain.ScannerEnabled = False
        uncountedform.ShowDialog()
        uncountedform.Dispose()
        uncountedform = Nothing
        Me.LaserMain.ScannerEnabled = True
        ProductCode.Focus()
    End Sub
    Private Sub CountedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountedButton.Click
        Dim countedform As Uncounted

        countedform = New Uncounted
        Uncounted_Products = False
        Me.LaserMain.ScannerEnabled = False
        countedform.ShowDialog()
        countedform.Dispose()
        countedform = Nothing
        Me.LaserMain.ScannerEnabled = True
        ProductCode.Focus()
    End Sub
    Private Sub AddProductButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddProductButton.Click
        Dim addproductform As AddProduct

        addproductform = New AddProduct
        Me.LaserMain.ScannerEnabled = False
        addproductform.ShowDialog()
        addproductform.Dispose()
        addproductform = Nothing
        Me.LaserMain.ScannerEnabled = True
        ProductCode.Focus()

    End Sub
    ''' <summary>
    ''' Lets the user pick an outlet and loads it. If the outlets form flags a reload, the current
    ''' outlet_id is loaded again. The application exits only when Load_Outlet fails while no outlet
    ''' has ever been loaded.
    ''' </summary>
    Private Sub OutletsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutletsButton.Click

        Dim outletsform As New OutletsForm

        Me.LaserMain.ScannerEnabled = False
        outletsform.ShowDialog()
        outletsform.Dispose()
        outletsform = Nothing
        Application.DoEvents()

        If reloadOutlet Then 'Same outlet has re-opened
            selected_outlet_id = outlet_id
        End If

        If Not (Load_Outlet()) Then
            If outlet_id = 0 Then
                Application.Exit()
            End If
        End If

        Me.LaserMain.ScannerEnabled = True

    End Sub
    ''' <summary>
    ''' Non-control keys other than digits are dropped, and whitespace too, so only digits and
    ''' editing keys reach the box.
    ''' </summary>
    Private Sub Barcode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Barcode.KeyPress
        If Not Char.IsControl(e.KeyChar) Then
            If Not ("0123456789".IndexOf(e.KeyChar) <> -1) Then
                e.Handled = True
            End If
        End If

        If Char.IsWhiteSpace(e.KeyChar) Then
            e.Handled = True
        End If

        Barcode.Text = Barcode.Text.Trim()
    End Sub

End Class
