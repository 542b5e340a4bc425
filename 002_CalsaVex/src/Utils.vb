' Manages barcodes on the global Products array, imports products or barcodes from another
' outlet's product file, reads a weight from a serial scale, and provides a few small checks. Each
' product has six barcode/factor slot pairs, and a barcode of 0 marks an empty slot.
' AssignBarcode, AssignAllBarcodes and searchOutlet fill those slots. Each then writes the barcode
' change record, rewrites the product file, copies files to backup and calls
' Main.Process_ProdCode, in that order. checkImportBarcodes and GetBCFactor read the same slots to
' report clashes and to look up a scanned code's factor. readScales and safeMessageBox depend on
' state held on Main: the serial port with its received text, and the scanner's enabled flag.
Imports System.Threading
Imports System.IO
Imports System.Text.RegularExpressions

Module Utils
    '=== modWaveout
    Public Enum Volumes As Integer
        OFF = 0
        LOW = 858993459
        NORMAL = 1717986918
        MEDIUM = &H99999999
        HIGH = &HCCCCCCCC
        VERY_HIGH = &HFFFFFFFF
    End Enum
    ''' <summary>
    ''' Bound to coredll.dll, so the call only resolves where the system provides that library; the
    ''' volume parameter is a plain Integer, not the Volumes type.
    ''' </summary>
    Declare Function waveOutSetVolume Lib "coredll.dll" (ByVal device As IntPtr, ByVal volume As Integer) As Integer

    'checks to see if there is at least one free barcode
    '----------------------------------------------------------------------------
    Public Function HasFreeBarcode(ByVal item As Integer) As Boolean
        ' A slot is free when its barcode is 0, so this is True if any of the six is 0. Or
        ' evaluates all six comparisons, which has no side effects here. AssignBarcode returns
        ' False instead of writing when all six are taken.
        Return (Products(item).Barcode1 = 0 Or Products(item).Barcode2 = 0 Or Products(item).Barcode3 = 0 Or Products(item).Barcode4 = 0 Or Products(item).Barcode5 = 0 Or Products(item).Barcode6 = 0)
    End Function

    'assigns the barcode to the first free barcode slot
    '----------------------------------------------------------------------------
    Public Function AssignBarcode(ByVal item As Integer, ByVal barcode As String, ByVal factor As Single) As Boolean
        ' A factor of 0 makes the user enter one; any other factor is stored as given. The barcode
        ' goes into the first slot holding 0, checked 1 through 6, and good gates the file writes
        ' so they run only when a slot was taken.
        Dim good As Boolean = False

        If factor = 0.0 Then
            Dim num_str As String
            Dim barcode_chk As Boolean = False

            factor = 1.0

            Dim barcode_form As New TextInput("Barcode factor", "1.0", True)
            ' Repeats until the input is blank or a positive number. Blank gives 1.0 and "6" gives
            ' 6.0, while "0", "-2" or "abc" leave barcode_chk False, show the error and open a
            ' fresh dialog prefilled with "1.0".
            While Not barcode_chk
                barcode_form.ShowDialog()
                num_str = Trim(barcode_form.Result)
                If num_str = "" Then
                    barcode_chk = True
                    factor = 1.0
                Else
                    If IsNumeric(num_str) Then
                        If Val(num_str) > 0 Then
                            barcode_chk = True
                            factor = CSng(Val(num_str))
                        End If
                    End If
                End If
                If Not barcode_chk Then
                    MsgBox("Factor must be a positive number", MsgBoxStyle.Exclamation, "Error")
                    ' Each retry disposes the old form and shows a new one, so the user starts
                    ' again from the default text.
                    barcode_form.Dispose()
                    barcode_form = New TextInput("Barcode factor", "1.0", True)
                End If
            End While
            barcode_form.Dispose()
            barcode_form = Nothing
        End If

        ' CLng runs before the assignment, so a barcode string it cannot convert throws with no
        ' slot changed; a numeric string loses any leading zeros when stored.
        If Products(item).Barcode1 = 0 Then
            Products(item).Barcode1 = CLng(barcode)
            Products(item).BCFactor1 = factor
            good = True

        ElseIf Products(item).Barcode2 = 0 Then
            Products(item).Barcode2 = CLng(barcode)
            Products(item).BCFactor2 = factor
            good = True

        ElseIf Products(item).Barcode3 = 0 Then
            Products(item).Barcode3 = CLng(barcode)
            Products(item).BCFactor3 = factor
            good = True

        ElseIf Products(item).Barcode4 = 0 Then
            Products(item).Barcode4 = CLng(barcode)
            Products(item).BCFactor4 = factor
            good = True

        ElseIf Products(item).Barcode5 = 0 Then
            Products(item).Barcode5 = CLng(barcode)
            Products(item).BCFactor5 = factor
            good = True

        ElseIf Products(item).Barcode6 = 0 Then
            Products(item).Barcode6 = CLng(barcode)
            Products(item).BCFactor6 = factor
            good = True
        End If

        ' The same persistence order is used by every barcode-changing path here: change record
        ' for the item, product file rewrite for its code, backup copy, then Main.Process_ProdCode
        ' with the code.
        If good Then
            write_Changes_File_BC(item)
            Write_Products_File(1, Products(item).Code)
            copy_files_to_backup(outlet_id, "A", True)
            Main.Process_ProdCode(Products(item).Code)
        End If
        ' False only when all six slots were already non-zero, in which case nothing was written.
        Return good
    End Function

    '----------------------------------------------------------------------------
    Public Function AssignAllBarcodes(ByVal item As Integer, ByVal prodinfo As product_data) As Boolean
        Dim good As Boolean = False
        Dim diffrent As Boolean = False

        ' Replaces all six pairs with prodinfo's, so a zero in prodinfo clears that slot instead
        ' of keeping the old barcode.
        Products(item).Barcode1 = prodinfo.Barcode1
        Products(item).BCFactor1 = prodinfo.BCFactor1
        Products(item).Barcode2 = prodinfo.Barcode2
        Products(item).BCFactor2 = prodinfo.BCFactor2
        Products(item).Barcode3 = prodinfo.Barcode3
        Products(item).BCFactor3 = prodinfo.BCFactor3
        Products(item).Barcode4 = prodinfo.Barcode4
        Products(item).BCFactor4 = prodinfo.BCFactor4
        Products(item).Barcode5 = prodinfo.Barcode5
        Products(item).BCFactor5 = prodinfo.BCFactor5
        Products(item).Barcode6 = prodinfo.Barcode6
        Products(item).BCFactor6 = prodinfo.BCFactor6

        ' The slots were overwritten before this Try, so if a file step throws, the in-memory
        ' product keeps the new barcodes while the full exception text is shown and False is
        ' returned.
        Try
            write_Changes_File_BC(item)
            Write_Products_File(1, Products(item).Code)
            copy_files_to_backup(outlet_id, "A", True)
            Main.Process_ProdCode(Products(item).Code)
            good = True
        Catch ex As Exception
            MsgBox([ex].ToString)
            good = False
        End Try

        Return good
    End Function

    '==========================================================================
    Public Function searchOutlet(ByVal outlet As Integer, ByVal barcode As String, ByVal showerrors As Boolean) As Boolean
        ' Scans the other outlet's product file for a row carrying barcode in any barcode column
        ' and acts on the first hit. If a local product has the row's code, the user may copy the
        ' row's barcodes to it or import the row under a generated code; otherwise the row may be
        ' imported under its own code. True means a local code match (whatever the user answered)
        ' or a completed own-code import; any error goes to errorhandler and returns False.
        Dim io_count As Integer
        Dim counter As Integer
        Dim found As Boolean = False
        Dim outlet_name As String = ""
        On Error GoTo errorhandler
        Dim outlet_counter As String = outlet.ToString
        ' Paths come from the outlet number: outlet 3 gives "\liquor/out3/hh_products1.txt" and
        ' "\liquor/out3/hh_config.txt".
        Dim ostring As String = "\liquor/out" & outlet_counter & "/hh_products1.txt"
        Dim ostring2 As String = "\liquor/out" & outlet_counter & "/hh_config.txt"
        Dim p_good As Boolean = False
        Dim row_array() As String
        Dim prod_code As String
        Dim line As String
        Dim data_in As String
        Dim prod_factor As Single
        ' True only while a new record at Products(num_products) is being filled, so errorhandler
        ' can undo the num_products increment if a conversion fails partway.
        Dim import_pending As Boolean = False

        Dim prods_input As New StreamReader(ostring)

        While Not prods_input.EndOfStream
            line = prods_input.ReadLine()
            data_in = line
            ' Columns used below: 0 code, 1 description, 2 bin, 3 vintage, 4 section, 5
            ' subsection, 6 size description, 7 size number, 8 UOM, 14 selling price, 16 to 27 six
            ' barcode/factor pairs, 28 and 29 min and max weight, 30 optic weight, 31 size code.
            row_array = data_in.Split(",")
            ' Rows with fewer than 27 fields are skipped without a message.
            If row_array.Length >= 27 Then
                prod_factor = 0
                ' Compared as text against columns 16, 18, 20, 22, 24 and 26, so "012" does not
                ' match a stored "12".
                If row_array(16) = barcode Or row_array(18) = barcode Or row_array(20) = barcode Or row_array(22) = barcode Or row_array(24) = barcode Or row_array(26) = barcode Then
                    prod_code = row_array(0)
                    If prod_code <> "" Then
                        ' Read again for each matching row; outlet_name and counter are used only
                        ' in the prompts and messages below.
                        Read_Config_File_Topline(ostring2, outlet_name, counter, Date.MinValue, Date.MinValue)
                        ' Products is indexed from 1 to num_products. Each local product with the
                        ' row's code is offered the copy in turn until one is accepted, and Exit
                        ' For leaves io_count on it for the message after the loop.
                        For io_count = 1 To num_products
                            If Products(io_count).Code = prod_code Then
                                found = True
                                If MsgBox("Product " & row_array(1).Replace(ControlChars.Quote, "") & " (" & row_array(6).Replace(ControlChars.Quote, "") & ") in outlet " & outlet_name & " has this barcode, and it's product code matches " & Products(io_count).Description & " (" & Products(io_count).SizeDesc & ") in this outlet. Copy barcodes to this product?", MsgBoxStyle.YesNo, "Assign barcode?") = MsgBoxResult.Yes Then
                                    ' Val turns an empty barcode or factor column into 0, an empty
                                    ' slot, instead of raising an error.
                                    Products(io_count).Barcode1 = CLng(Val(row_array(16)))
                                    Products(io_count).BCFactor1 = CSng(Val(row_array(17)))
                                    Products(io_count).Barcode2 = CLng(Val(row_array(18)))
                                    Products(io_count).BCFactor2 = CSng(Val(row_array(19)))
                                    Products(io_count).Barcode3 = CLng(Val(row_array(20)))
                                    Products(io_count).BCFactor3 = CSng(Val(row_array(21)))
                                    Products(io_count).Barcode4 = CLng(Val(row_array(22)))
                                    Products(io_count).BCFactor4 = CSng(Val(row_array(23)))
                                    Products(io_count).Barcode5 = CLng(Val(row_array(24)))
                                    Products(io_count).BCFactor5 = CSng(Val(row_array(25)))
                                    Products(io_count).Barcode6 = CLng(Val(row_array(26)))
                                    Products(io_count).BCFactor6 = CSng(Val(row_array(27)))
                                    write_Changes_File_BC(io_count)
                                    Write_Products_File(1, Products(io_count).Code)
                                    copy_files_to_backup(outlet_id, "A", True)
                                    p_good = True
                                    ' Runs after the product has already been written, and its
                                    ' result is not used, so any clash it finds only produces its
                                    ' message.
                                    checkImportBarcodes(Products(io_count))
                                    Main.Process_ProdCode(Products(io_count).Code)
                                    Exit For
                                End If
                            End If
                        Next
                        ' found without p_good means a local product shares the row's code but the
                        ' copy was declined. Importing under that code would duplicate it, so a
                        ' code from get_new_code is offered instead.
                        If found And p_good Then
                            MsgBox("Assigned barcode to " & Products(io_count).Description.Replace(ControlChars.Quote, "") & " (" & Products(io_count).SizeDesc.Replace(ControlChars.Quote, "") & ") found in outlet " & outlet_name & "(" & counter & ")", MsgBoxStyle.Information, "Barcode assigned")
                            last_product_code = Products(io_count).Code
                            Main.Process_ProdCode(last_product_code)
                        ElseIf found Then
                            If MsgBox("Import " & row_array(0) & " " & row_array(1).Replace(ControlChars.Quote, "") & " (" & row_array(6).Replace(ControlChars.Quote, "") & ") from outlet " & outlet_name & "(" & counter & ") using a generated product code?", MsgBoxStyle.YesNo, "Import product") = MsgBoxResult.Yes Then
                                ' At 20000 products the import is skipped without a message; found
                                ' is already True in this branch, so the scan still stops.
                                If num_products < 20000 Then
                                    num_products += 1
                                    import_pending = True
                                    ' num_products was incremented first, so the new record is the
                                    ' last counted entry, and any failure before import_pending is
                                    ' reset is rolled back by errorhandler.
                                    Products(num_products).Code = get_new_code()
                                    Products(num_products).Description = row_array(1).Replace(ControlChars.Quote, "")
                                    Products(num_products).BinNumber = row_array(2).Replace(ControlChars.Quote, "")
                                    ' Unlike the Val calls for barcodes, CInt, CSng and CType
                                    ' throw on empty or non-numeric text, which sends control to
                                    ' errorhandler with import_pending still True.
                                    Products(num_products).Vintage = CInt(row_array(3))
                                    Products(num_products).Section = CInt(row_array(4))
                                    Products(num_products).Subsection = CInt(row_array(5))
                                    Products(num_products).SizeDesc = row_array(6).Replace(ControlChars.Quote, "")
                                    Products(num_products).SizeNumber = CInt(row_array(7))
                                    Products(num_products).UOM = CSng(row_array(8))
                                    Products(num_products).OpenItems = 0
                                    Products(num_products).OpenUnits = 0
                                    Products(num_products).TransItems = 0
                                    Products(num_products).TransUnits = 0
                                    Products(num_products).SellingPrice = CSng(row_array(14))
                                    Products(num_products).Live = True
                                    Products(num_products).Barcode1 = CLng(Val(row_array(16)))
                                    Products(num_products).BCFactor1 = CSng(Val(row_array(17)))
                                    Products(num_products).Barcode2 = CLng(Val(row_array(18)))
                                    Products(num_products).BCFactor2 = CSng(Val(row_array(19)))
                                    Products(num_products).Barcode3 = CLng(Val(row_array(20)))
                                    Products(num_products).BCFactor3 = CSng(Val(row_array(21)))
                                    Products(num_products).Barcode4 = CLng(Val(row_array(22)))
                                    Products(num_products).BCFactor4 = CSng(Val(row_array(23)))
                                    Products(num_products).Barcode5 = CLng(Val(row_array(24)))
                                    Products(num_products).BCFactor5 = CSng(Val(row_array(25)))
                                    Products(num_products).Barcode6 = CLng(Val(row_array(26)))
                                    Products(num_products).BCFactor6 = CSng(Val(row_array(27)))
                                    Products(num_products).MinWeight = CType(row_array(28), Long)
                                    Products(num_products).MaxWeight = CType(row_array(29), Long)
                                    Products(num_products).SizeCode = CInt(row_array(31))
                                    ' This branch sets OpticWeight to 0, while the own-code import
                                    ' reads it from column 30.
                                    Products(num_products).OpticWeight = 0
                                    Products(num_products).CloseItems = 0
                                    Products(num_products).CloseUnits = 0
                                    import_pending = False
                                    checkImportBarcodes(Products(num_products))
                                    ' Inclusive bounds: the new code is appended for bars 0
                                    ' through num_bars, num_bars + 1 calls.
                                    For bar_count As Integer = 0 To num_bars
                                        Append_Products_File(bar_count, Products(num_products).Code)
                                    Next

                                    ' Change records are written for the added product, its
                                    ' barcodes and its weights, then the audit line and the backup
                                    ' copy. The weights are narrowed with CInt, and 0 is passed as
                                    ' the third weight.
                                    write_Changes_File_AP(Products(num_products).Code, Products(num_products).Description, Products(num_products).Section, Products(num_products).Subsection, Products(num_products).SizeDesc, Products(num_products).SizeNumber, Products(num_products).SellingPrice, Products(num_products).SizeCode)
                                    write_Changes_File_BC(num_products)
                                    write_Changes_File_WT(Products(num_products).Code, CInt(Products(num_products).MinWeight), CInt(Products(num_products).MaxWeight), 0)
                                    write_AuditTrail_File("Add Product - " & Products(num_products).Description)
                                    copy_files_to_backup(outlet_id, "A", True)
                                    last_product_code = Products(num_products).Code
                                    Main.Process_ProdCode(last_product_code)
                                    found = True
                                End If
                            End If
                        Else
                            ' No local product has this code, so the row can be imported with its
                            ' own code.
                            If MsgBox("Import " & row_array(0) & " " & row_array(1).Replace(ControlChars.Quote, "") & " (" & row_array(6).Replace(ControlChars.Quote, "") & ") from outlet " & outlet_name & "(" & counter & ")?", MsgBoxStyle.YesNo, "Import product") = MsgBoxResult.Yes Then
                                If num_products < 20000 Then
                                    num_products += 1
                                    import_pending = True
                                    Products(num_products).Code = row_array(0)
                                    Products(num_products).Description = row_array(1).Replace(ControlChars.Quote, "")
                                    Products(num_products).BinNumber = row_array(2).Replace(ControlChars.Quote, "")
                                    Products(num_products).Vintage = CInt(row_array(3))
                                    Products(num_products).Section = CInt(row_array(4))
                                    Products(num_products).Subsection = CInt(row_array(5))
                                    Products(num_products).SizeDesc = row_array(6).Replace(ControlChars.Quote, "")
                                    Products(num_products).SizeNumber = CInt(row_array(7))
                                    Products(num_products).UOM = CSng(row_array(8))
                                    Products(num_products).OpenItems = 0
                                    Products(num_products).OpenUnits = 0
                                    Products(num_products).TransItems = 0
                                    Products(num_products).TransUnits = 0
                                    Products(num_products).SellingPrice = CSng(row_array(14))
                                    Products(num_products).Live = True
                                    Products(num_products).Barcode1 = CLng(Val(row_array(16)))
                                    Products(num_products).BCFactor1 = CSng(Val(row_array(17)))
                                    Products(num_products).Barcode2 = CLng(Val(row_array(18)))
                                    Products(num_products).BCFactor2 = CSng(Val(row_array(19)))
                                    Products(num_products).Barcode3 = CLng(Val(row_array(20)))
                                    Products(num_products).BCFactor3 = CSng(Val(row_array(21)))
                                    Products(num_products).Barcode4 = CLng(Val(row_array(22)))
                                    Products(num_products).BCFactor4 = CSng(Val(row_array(23)))
                                    Products(num_products).Barcode5 = CLng(Val(row_array(24)))
                                    Products(num_products).BCFactor5 = CSng(Val(row_array(25)))
                                    Products(num_products).Barcode6 = CLng(Val(row_array(26)))
                                    Products(num_products).BCFactor6 = CSng(Val(row_array(27)))
                                    Products(num_products).MinWeight = CLng(row_array(28))
                                    Products(num_products).MaxWeight = CLng(row_array(29))
                                    Products(num_products).OpticWeight = CLng(row_array(30))
                                    Products(num_products).SizeCode = CInt(row_array(31))
                                    Products(num_products).CloseItems = 0
                                    Products(num_products).CloseUnits = 0
                                    import_pending = False
                                    checkImportBarcodes(Products(num_products))
                                    For bar_num As Integer = 0 To num_bars
                                        Append_Products_File(bar_num, Products(num_products).Code)
                                    Next
                                    write_Changes_File_AP(Products(num_products).Code, Products(num_products).Description, Products(num_products).Section, Products(num_products).Subsection, Products(num_products).SizeDesc, Products(num_products).SizeNumber, Products(num_products).SellingPrice, Products(num_products).SizeCode)
                                    write_Changes_File_BC(num_products)
                                    write_Changes_File_WT(Products(num_products).Code, CInt(Products(num_products).MinWeight), CInt(Products(num_products).MaxWeight), 0)
                                    write_AuditTrail_File("Add Product - " & Products(num_products).Description)
                                    copy_files_to_backup(outlet_id, "A", True)
                                    last_product_code = row_array(0)
                                    Main.Process_ProdCode(last_product_code)
                                    ' Set only after a completed import, so declining or hitting
                                    ' the 20000 limit lets the scan go on to later rows with the
                                    ' same barcode.
                                    found = True
                                End If
                            End If
                        End If
                    Else

                    End If
                End If
            End If
            ' Only the first row that sets found is acted on; later rows carrying the same barcode
            ' are never read.
            If found Then Exit While
        End While

        prods_input.Close()
        Return found

        '==========================================================
errorhandler:
        ' Reached from any failing statement, including creating the StreamReader when the file is
        ' missing, in which case prods_input is still Nothing.
        If prods_input IsNot Nothing Then prods_input.Close()
        If import_pending Then num_products -= 1
        ' showerrors only decides whether Err.Description is shown; the result is False either
        ' way.
        If showerrors Then MsgBox(Err.Description)
        Err.Clear()
        Return False

    End Function

    '-----------------------------------------------------------------
    Public Function readScales() As Integer
        ' Returns the weight as an Integer, or -1 when nothing arrived or the text fits neither
        ' format; a successful read also stores it in Main.scaleWeight.
        Dim i As Integer = -1

        ' serialInData is cleared before the port opens and read only after it closes, so the
        ' scale's text must arrive within the 500 ms the port is open.
        Main.serialInData = ""
        Main.port1.Open()
        Thread.Sleep(500)
        Main.port1.Close()

        If Main.serialInData <> "" Then
            ' InStr is 1-based, returns 0 when "ST" is absent, and compares case-insensitively
            ' here.
            Dim pos As Integer = InStr(Main.serialInData, "ST", CompareMethod.Text)

            If pos > 0 Then
                ' Substring is 0-based, so start 4 + pos skips "ST" and the three characters after
                ' it: with "ST" at position 1, indexes 5 to 12 are taken. Val reads the leading
                ' number of that slice, and CInt rounds halves to even.
                Main.scaleWeight = CInt(Val(Main.serialInData.Substring(4 + pos, 8)))

                i = Main.scaleWeight
            Else
                Dim info As String = Main.serialInData
                ' Without "ST", the text is cut at each "g" and only a first piece of exactly 13
                ' characters is accepted; for example "      1234.56" gives Val 1234.56, rounded
                ' to 1235.
                Dim words() As String = info.Split("g")

                If words(0).Length = 13 Then
                    Main.scaleWeight = CInt(Math.Round(Val(words(0))))

                    i = Main.scaleWeight
                Else
                    i = -1
                End If
            End If
        Else
            i = -1
        End If

        Return i
    End Function

    Public Function isAlpha(ByVal letterChar As String) As Boolean
        ' Each * inside the brackets is a literal asterisk, so the pattern allows word characters,
        ' '*', '_', space and '.'; under ECMAScript, \w covers only ASCII letters, digits and
        ' underscore. "Gin 70cl" and the empty string match, while "A-1" and "é" do not.
        Return Regex.IsMatch(letterChar, "^[\w*_* *\.*]*$", RegexOptions.ECMAScript)
    End Function

    '==========================================================
    Function GetBCFactor(ByVal pindex As Integer, ByVal barcode As String) As Single
        ' Slots are compared as numbers through CDbl, so "0012" matches a stored 12, and a string
        ' CDbl cannot parse throws. If no slot matches, the factor is 1.0.
        If Products(pindex).Barcode1 = CDbl(barcode) Then
            Return Products(pindex).BCFactor1
        ElseIf Products(pindex).Barcode2 = CDbl(barcode) Then
            Return Products(pindex).BCFactor2
        ElseIf Products(pindex).Barcode3 = CDbl(barcode) Then
            Return Products(pindex).BCFactor3
        ElseIf Products(pindex).Barcode4 = CDbl(barcode) Then
            Return Products(pindex).BCFactor4
        ElseIf Products(pindex).Barcode5 = CDbl(barcode) Then
            Return Products(pindex).BCFactor5
        ElseIf Products(pindex).Barcode6 = CDbl(barcode) Then
            Return Products(pindex).BCFactor6
        Else
            Return 1.0!
        End If
    End Function

    '--------------------------------------------------------------------------
    Function checkImportBarcodes(ByVal prod_code As String, ByVal prod_desc As String, ByVal bc1 As Long, ByVal bc2 As Long, ByVal bc3 As Long, ByVal bc4 As Long, ByVal bc5 As Long, ByVal bc6 As Long) As Boolean
        ' Packs the loose fields into a product_data holding only code, description and six
        ' barcodes, with factors at their defaults, and runs the main check.
        Return checkImportBarcodes(New product_data() With {.Code = prod_code, .Description = prod_desc, .Barcode1 = bc1, .Barcode2 = bc2, .Barcode3 = bc3, .Barcode4 = bc4, .Barcode5 = bc5, .Barcode6 = bc6})
    End Function

    '--------------------------------------------------------------------------
    Function checkImportBarcodes(ByVal selected_prod As product_data) As Boolean
        ' Looks up each non-zero barcode in slot order with FindBarcode, treating 0 as not found.
        ' The first barcode held by a product with a different code shows one message naming that
        ' product, and Exit Function then returns the default False. A barcode found on a product
        ' with the same code is no clash, and True comes only when all six slots pass.
        Dim good_import As Boolean = False
        Dim prod_pos As Long
        Dim found_p_data As product_data
        Dim message As String

        If selected_prod.Barcode1 <> 0 Then
            prod_pos = FindBarcode(CStr(selected_prod.Barcode1))
            If prod_pos <> 0 And selected_prod.Code <> Products(CInt(prod_pos)).Code Then
                found_p_data = Products(CInt(prod_pos))
                message = "Product" & ControlChars.NewLine & selected_prod.Code & " " & selected_prod.Description & ControlChars.NewLine & "has barcode(s) already assigned to" & ControlChars.NewLine & found_p_data.Code & " " & found_p_data.Description
                MsgBox(message, MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If

        ' Slots 2 to 6 repeat the slot 1 check; the first clash ends the whole check, so later
        ' slots are not examined.
        If selected_prod.Barcode2 <> 0 Then
            prod_pos = FindBarcode(CStr(selected_prod.Barcode2))
            If prod_pos <> 0 And selected_prod.Code <> Products(CInt(prod_pos)).Code Then
                found_p_data = Products(CInt(prod_pos))
                message = "Product " & ControlChars.NewLine & selected_prod.Code & " " & selected_prod.Description & ControlChars.NewLine & "has barcode(s) already assigned to " & ControlChars.NewLine & found_p_data.Code & " " & found_p_data.Description
                MsgBox(message, MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If

        If selected_prod.Barcode3 <> 0 Then
            prod_pos = FindBarcode(CStr(selected_prod.Barcode3))
            If prod_pos <> 0 And selected_prod.Code <> Products(CInt(prod_pos)).Code Then
                found_p_data = Products(CInt(prod_pos))
                message = "Product " & ControlChars.NewLine & selected_prod.Code & " " & selected_prod.Description & ControlChars.NewLine & "has barcode(s) already assigned to " & ControlChars.NewLine & found_p_data.Code & " " & found_p_data.Description
                MsgBox(message, MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If

        If selected_prod.Barcode4 <> 0 Then
            prod_pos = FindBarcode(CStr(selected_prod.Barcode4))
            If prod_pos <> 0 And selected_prod.Code <> Products(CInt(prod_pos)).Code Then
                found_p_data = Products(CInt(prod_pos))
                message = "Product " & ControlChars.NewLine & selected_prod.Code & " " & selected_prod.Description & ControlChars.NewLine & "has barcode(s) already assigned to " & ControlChars.NewLine & found_p_data.Code & " " & found_p_data.Description
                MsgBox(message, MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If

        If selected_prod.Barcode5 <> 0 Then
            prod_pos = FindBarcode(CStr(selected_prod.Barcode5))
            If prod_pos <> 0 And selected_prod.Code <> Products(CInt(prod_pos)).Code Then
                found_p_data = Products(CInt(prod_pos))
                message = "Product " & ControlChars.NewLine & selected_prod.Code & " " & selected_prod.Description & ControlChars.NewLine & "has barcode(s) already assigned to " & ControlChars.NewLine & found_p_data.Code & " " & found_p_data.Description
                MsgBox(message, MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If

        If selected_prod.Barcode6 <> 0 Then
            prod_pos = FindBarcode(CStr(selected_prod.Barcode6))
            If prod_pos <> 0 And selected_prod.Code <> Products(CInt(prod_pos)).Code Then
                found_p_data = Products(CInt(prod_pos))
                message = "Product " & ControlChars.NewLine & selected_prod.Code & " " & selected_prod.Description & ControlChars.NewLine & "has barcode(s) already assigned to " & ControlChars.NewLine & found_p_data.Code & " " & found_p_data.Description
                MsgBox(message, MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If
        good_import = True
        Return good_import
    End Function

    Function safeMessageBox(ByVal prompt As Object, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As Object = Nothing) As MsgBoxResult
        ' The scanner is off exactly while the modal box is open. There is no Finally, so it is
        ' switched back on only when MsgBox returns normally.
        Main.LaserMain.ScannerEnabled = False
        Dim holding As MsgBoxResult = MsgBox(prompt, buttons, title)
        Main.LaserMain.ScannerEnabled = True
        Return holding
    End Function
End Module
