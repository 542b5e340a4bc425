''' <summary>
''' Loads, saves and patches each bar's products text file, which holds one comma-separated header
''' line followed by one line per product. Bar 1's file carries the full product record, while every
''' other bar's file carries only the code, counts, price and live flag, in the same product order.
''' read_Products_File fills the shared Products array, either from scratch or, on later calls, by
''' refreshing the entries already loaded. Write_Products_File rewrites a whole file from memory, or
''' patches just one product's line. Append_Products_File adds one product's line at the end of a
''' file. Every line is parsed through get_parameter, which walks the fields of the line using the
''' shared startpos cursor.
''' </summary>
Module ProductsFile

    ''' <summary>
    ''' Goes between the outlet directory and the bar number to build each file name. For example,
    ''' bar 2 gives "\liquor" &amp; outlet_dir &amp; "\HH_Products2.TXT".
    ''' </summary>
    Public Const productsfilestem As String = "\HH_Products"

    ''' <summary>
    ''' Returns True only when the file was found, was not empty, held no more than 20000 products
    ''' and, for bar 1, passed the code check. Every failure shows a message box and leaves the
    ''' result False.
    ''' </summary>
    Public Function read_Products_File(ByVal barnum As Integer, ByVal firsttime As Boolean) As Boolean
        ' Any conversion error, such as CInt on a non-numeric field, jumps to the handler at the
        ' end. The handler shows the error and the current product's description, then exits.
        On Error GoTo Read_Products_File_Err
        Dim ok As Boolean = True
        Dim num_products As Integer
        Dim i As Integer, numstock As Integer
        Dim listcat As String
        Dim afile As System.IO.StreamReader
        Dim aline As String
        Dim fid As String, temp_str As String, feedcode As String
        fid = "\liquor" & outlet_dir & productsfilestem & CStr(barnum) & ".TXT"
        If System.IO.File.Exists(fid) Then
            afile = System.IO.File.OpenText(fid)
            aline = afile.ReadLine()
            If Not aline Is Nothing Then
                ' startpos is reset before each line so that the successive get_parameter calls
                ' read that line's fields from its first character.
                startpos = 1
                listcat = get_parameter(aline, True, False)
                Bar_Name = get_parameter(aline, True, False)
                ' The header holds the outlet name, the bar name, the product count and then five
                ' more numbers. The fifth numeric field after the count is read with the
                ' last-field flag set, and the same flag closes every line parsed in this file.
                num_products = CInt(get_parameter(aline, False, False))
                ' These fields are read only to move past them, and each value overwrites the one
                ' before in numstock.
                numstock = CInt(get_parameter(aline, False, False))
                numstock = CInt(get_parameter(aline, False, False))
                numstock = CInt(get_parameter(aline, False, False))
                numstock = CInt(get_parameter(aline, False, False))
                numstock = CInt(get_parameter(aline, False, True))

                ' A count over the 20000 limit skips loading entirely and returns False after the
                ' message.
                If num_products <= 20000 Then
                    i = 0
                    ' The loop ends when the stream has no more characters or when a bar 1 code
                    ' mismatch has cleared ok. Products is filled from index 1, so element 0 is
                    ' never used here.
                    While afile.Peek >= 0 And ok And i <= num_products
                        ' On the first load every line is parsed as a full 32-field bar 1 record
                        ' and Code is set from the file. Later loads keep the codes already in
                        ' memory.
                        If firsttime Then
                            aline = afile.ReadLine()
                            i = i + 1
                            startpos = 1
                            Products(i).Code = get_parameter(aline, True, False)
                            Products(i).Description = get_parameter(aline, True, False)
                            Products(i).BinNumber = get_parameter(aline, True, False)
                            Products(i).Vintage = CInt(get_parameter(aline, False, False))
                            Products(i).Section = CInt(get_parameter(aline, False, False))
                            Products(i).Subsection = CInt(get_parameter(aline, False, False))
                            Products(i).SizeDesc = get_parameter(aline, True, False)
                            ' Val reads the leading numeric part of the text, and yields 0 when
                            ' there is none. This lets a blank or partly numeric size or UOM field
                            ' load without an error, unlike the bare CInt used on most fields.
                            Products(i).SizeNumber = CInt(Val(get_parameter(aline, False, False)))
                            Products(i).UOM = CSng(Val(get_parameter(aline, False, False)))
                            ' This is the stock field, which the writers always emit as "0.00". It
                            ' is read into numstock only to step past it and is then discarded.
                            numstock = CInt(Val(get_parameter(aline, False, False)))
                            Products(i).OpenItems = CInt(Val(get_parameter(aline, False, False)))
                            Products(i).OpenUnits = CInt(get_parameter(aline, False, False))
                            Products(i).TransItems = CInt(get_parameter(aline, False, False))
                            Products(i).TransUnits = CInt(get_parameter(aline, False, False))
                            Products(i).SellingPrice = CSng(get_parameter(aline, False, False))
                            ' Bar 1 writes the live flag as 1 or 0, while the other bars write
                            ' True or False. CBool accepts both forms.
                            Products(i).Live = CBool(get_parameter(aline, False, False))
                            ' Each barcode goes through Val, then Double, then CLng, so an empty
                            ' or non-numeric field becomes 0 rather than an error. Each barcode is
                            ' followed by its factor, six pairs in all.
                            Products(i).Barcode1 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).BCFactor1 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).Barcode2 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).BCFactor2 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).Barcode3 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).BCFactor3 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).Barcode4 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).BCFactor4 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).Barcode5 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).BCFactor5 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).Barcode6 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).BCFactor6 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                            Products(i).MinWeight = CLng(get_parameter(aline, False, False))
                            Products(i).MaxWeight = CLng(get_parameter(aline, False, False))
                            Products(i).OpticWeight = CLng(get_parameter(aline, False, False))
                            Products(i).SizeCode = CInt(get_parameter(aline, False, True))
                            ' Closing counts are not stored in the file, so they start at zero on
                            ' every load.
                            Products(i).CloseItems = 0
                            Products(i).CloseUnits = 0
                            ' These module-wide flags are only ever set here and never cleared. A
                            ' single product with a positive weight switches them on for the whole
                            ' session.
                            If Products(i).MaxWeight > 0 Then Main.weights = True
                            If Products(i).OpticWeight > 0 Then Main.opticWeights = True
                        Else
                            ' This is a reload into an array already filled. Line i of the file is
                            ' assumed to describe Products(i), which was loaded on the first pass.
                            aline = afile.ReadLine()
                            i = i + 1
                            startpos = 1
                            ' The code is read into feedcode, not into Products(i).Code, so that
                            ' the stored code can be compared with the file's code below.
                            feedcode = get_parameter(aline, True, False)
                            If barnum = 1 Then
                                ' For bar 1 every field except the code is refreshed from the
                                ' file.
                                Products(i).Description = get_parameter(aline, True, False)
                                Products(i).BinNumber = get_parameter(aline, True, False)
                                Products(i).Vintage = CInt(get_parameter(aline, False, False))
                                Products(i).Section = CInt(get_parameter(aline, False, False))
                                Products(i).Subsection = CInt(get_parameter(aline, False, False))
                                Products(i).SizeDesc = get_parameter(aline, True, False)
                                Products(i).SizeNumber = CInt(get_parameter(aline, False, False))
                                Products(i).UOM = CSng(get_parameter(aline, False, False))
                                numstock = CInt(Val(get_parameter(aline, False, False)))
                                Products(i).OpenItems = CInt(get_parameter(aline, False, False))
                                Products(i).OpenUnits = CInt(get_parameter(aline, False, False))
                                Products(i).TransItems = CInt(get_parameter(aline, False, False))
                                Products(i).TransUnits = CInt(get_parameter(aline, False, False))
                                Products(i).SellingPrice = CSng(get_parameter(aline, False, False))
                                Products(i).Live = CBool(get_parameter(aline, False, False))
                                Products(i).Barcode1 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).BCFactor1 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).Barcode2 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).BCFactor2 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).Barcode3 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).BCFactor3 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).Barcode4 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).BCFactor4 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).Barcode5 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).BCFactor5 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).Barcode6 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).BCFactor6 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                                Products(i).MinWeight = CLng(get_parameter(aline, False, False))
                                Products(i).MaxWeight = CLng(get_parameter(aline, False, False))
                                Products(i).OpticWeight = CLng(get_parameter(aline, False, False))
                                Products(i).SizeCode = CInt(get_parameter(aline, False, True))
                                Products(i).CloseItems = 0
                                Products(i).CloseUnits = 0
                            Else
                                ' Other bars' lines have only seven fields: the code, the four
                                ' open and transfer counts, the price and the live flag.
                                ' Description, barcodes and weights therefore stay as bar 1 last
                                ' set them.
                                Products(i).OpenItems = CInt(get_parameter(aline, False, False))
                                Products(i).OpenUnits = CInt(get_parameter(aline, False, False))
                                Products(i).TransItems = CInt(get_parameter(aline, False, False))
                                Products(i).TransUnits = CInt(get_parameter(aline, False, False))
                                Products(i).SellingPrice = CSng(get_parameter(aline, False, False))
                                Products(i).Live = CBool(get_parameter(aline, False, True))
                                Products(i).CloseItems = 0
                                Products(i).CloseUnits = 0
                            End If
                            If barnum = 1 Then
                                ' Only bar 1 is checked. A mismatch means the file's order no
                                ' longer matches the array, so loading stops at that line and the
                                ' function returns False.
                                If Products(i).Code <> feedcode Then
                                    ok = False
                                    MsgBox("Product files are out of synch " & feedcode)
                                End If
                            End If
                        End If
                    End While
                    ' The count comes from the lines actually read, not from the header. For
                    ' example, a header saying 500 over a file with 480 product lines sets
                    ' num_products to 480.
                    Publics.num_products = i
                Else

                    MsgBox("The number of products in the file (" & CStr(num_products) & ") exceeds the maximum of " & CStr(20000), , "CalsaVex")
                    ok = False
                End If
                If ok Then
                    afile.Close()
                    read_Products_File = True
                End If
            Else
                afile.Close()
                MsgBox("No products found", , "CalsaVex")
            End If
        Else
            MsgBox("Products file " & fid & " not found.", , "CalsaVex")
        End If
Read_Products_File_End:
        Exit Function
Read_Products_File_Err:
        ' If the error happens before any product line has been read, i is still 0.
        MsgBox(Err.Description & CChar(ChrW(13)) & Products(i).Description)
        Resume Read_Products_File_End
        Resume Next
    End Function

    ''' <summary>
    ''' Rewrites the whole file for one bar from the Products array. Products 1 to num_products are
    ''' written in array order, which is the order read_Products_File relies on when it reloads.
    ''' </summary>
    Public Function Write_Products_File(ByVal barnum As Integer) As Integer
        On Error GoTo Write_Products_File1_Err
        Dim i As Integer
        Dim afile As System.IO.StreamWriter
        Dim aline As String
        Dim fid As String
        ' Uses the same path as read_Products_File, so that a written file can be read back.
        fid = "\liquor" & Publics.outlet_dir & productsfilestem & CStr(barnum) & ".TXT"

        If System.IO.File.Exists(fid) Then
            ' The old file is deleted before a new one is created, so an error partway through
            ' leaves a shortened file.
            System.IO.File.Delete(fid)
        End If
        afile = System.IO.File.CreateText(fid)
        ' The header has the same eight fields that read_Products_File parses. The count comes
        ' from num_products, and the five trailing numbers are written as zeros.
        afile.WriteLine(Chr(34) & outlet_name & Chr(34) & "," & Chr(34) & Bars(barnum).Bar_Name & Chr(34) & "," & CStr(num_products) & ",0,0,0,0,0")
        Dim mon As Short
        For i = 1 To num_products
            If barnum = 1 Then
                ' Bar 1 stores the live flag as 1 or 0, not as True or False.
                If Products(i).Live Then
                    mon = 1
                Else
                    mon = 0
                End If
                ' The stock field is always written as 0.00. The price uses two decimals without
                ' digit grouping, so 1234.5 becomes 1234.50 and no thousands comma splits the
                ' field.
                afile.WriteLine(Products(i).Code & "," & Chr(34) & Products(i).Description & Chr(34) & "," & Chr(34) & _
                    Products(i).BinNumber & Chr(34) & "," & CStr(Products(i).Vintage) & "," & CStr(Products(i).Section) & _
                    "," & CStr(Products(i).Subsection) & "," & Chr(34) & Products(i).SizeDesc & Chr(34) & "," & CStr(Products(i).SizeNumber) & _
                    "," & CStr(Products(i).UOM) & "," & "0.00," & CStr(Products(i).OpenItems) & "," & CStr(Products(i).OpenUnits) & "," & _
                    CStr(Products(i).TransItems) & "," & CStr(Products(i).TransUnits) & "," & _
                    FormatNumber(Products(i).SellingPrice, 2, , , TriState.False) & "," & CStr(mon) & "," & _
                    CStr(Products(i).Barcode1) & "," & CStr(Products(i).BCFactor1) & "," & _
                    CStr(Products(i).Barcode2) & "," & CStr(Products(i).BCFactor2) & "," & _
                    CStr(Products(i).Barcode3) & "," & CStr(Products(i).BCFactor3) & "," & _
                    CStr(Products(i).Barcode4) & "," & CStr(Products(i).BCFactor4) & "," & _
                    CStr(Products(i).Barcode5) & "," & CStr(Products(i).BCFactor5) & "," & _
                    CStr(Products(i).Barcode6) & "," & CStr(Products(i).BCFactor6) & "," & _
                    CStr(Products(i).MinWeight) & "," & CStr(Products(i).MaxWeight) & "," & _
                    CStr(Products(i).OpticWeight) & "," & CStr(Products(i).SizeCode))
            Else
                ' Other bars get the seven-field short line, with Live written by CStr as True or
                ' False.
                afile.WriteLine(Products(i).Code & "," & CStr(Products(i).OpenItems) & "," & CStr(Products(i).OpenUnits) & "," & _
                        CStr(Products(i).TransItems) & "," & CStr(Products(i).TransUnits) & "," & FormatNumber(Products(i).SellingPrice, 2, , , TriState.False) & "," & CStr(Products(i).Live))
            End If
        Next
        afile.Close()
Write_Products_File1_End:
        Exit Function
Write_Products_File1_Err:
        MsgBox(Err.Description)
        Resume Write_Products_File1_End
        Resume Next
    End Function

    ''' <summary>
    ''' Rewrites one bar's file with a fresh header, then adds a line for the given product code
    ''' after the existing product lines. The header takes the in-memory num_products, so the new
    ''' product is expected to be in Products already and counted.
    ''' </summary>
    Public Function Append_Products_File(ByVal bar_number As Integer, ByVal productcode As String)
        On Error GoTo Append_Products_File_Err
        Dim i As Integer
        Dim filestem As Char()
        Dim afile As System.IO.StreamWriter
        Dim outarray As String
        Dim aline As String
        Dim aFIle1 As System.IO.StreamReader
        ' The file stem has no extension, so that the same stem can name both the .txt file and
        ' its .tmp copy.
        filestem = "\liquor" & Publics.outlet_dir & productsfilestem & CStr(bar_number)
        If System.IO.File.Exists(filestem & ".txt") Then
            System.IO.File.Copy(filestem & ".txt", filestem & ".tmp")
            aFIle1 = System.IO.File.OpenText(filestem & ".tmp")
        Else
            ' If the bar's file does not exist, nothing is written.
            Exit Function
        End If

        ' The old content is kept in the .tmp copy, so the .txt file can be opened here for
        ' writing, which replaces its content.
        afile = New System.IO.StreamWriter(filestem & ".txt")
        ' Output .tmp file
        ' Close .tmp file
        'Delete .tmp file

        outarray = Chr(34) & outlet_name & Chr(34)
        ' Unlike the header written by Write_Products_File, this one carries num_bars and fixed
        ' trailing values in the slots after the count.
        outarray = outarray & "," & Chr(34) & Bars(bar_number).Bar_Name & Chr(34)
        outarray = outarray & "," & CStr(num_products)
        outarray = outarray & "," & CStr(num_bars)
        outarray = outarray & "," & CStr(0)
        outarray = outarray & "," & CStr(0)
        outarray = outarray & "," & CStr(0)
        outarray = outarray & "," & CStr(4)
        afile.WriteLine(outarray)
        ' The old header line is read and dropped, because the new header above replaces it.
        aline = aFIle1.ReadLine()
        ' Every old product line is copied through unchanged, so existing products keep their
        ' place and the new one lands last.
        afile.Write(aFIle1.ReadToEnd)
        aFIle1.Close()
        ' Every Products entry whose code matches gets a line, and a code that matches nothing
        ' adds no line.
        For i = 1 To num_products
            If Products(i).Code = productcode Then
                If bar_number = 1 Then
                    ' A product added this way is always written as live, through the fixed 1 in
                    ' the flag field.
                    afile.WriteLine(Products(i).Code & "," & Chr(34) & Products(i).Description & Chr(34) & "," & Chr(34) & _
                        Products(i).BinNumber & Chr(34) & "," & CStr(Products(i).Vintage) & "," & CStr(Products(i).Section) & _
                        "," & CStr(Products(i).Subsection) & "," & Chr(34) & Products(i).SizeDesc & Chr(34) & "," & CStr(Products(i).SizeNumber) & _
                        "," & CStr(Products(i).UOM) & "," & "0.00," & CStr(Products(i).OpenItems) & "," & CStr(Products(i).OpenUnits) & "," & _
                        CStr(Products(i).TransItems) & "," & CStr(Products(i).TransUnits) & "," & _
                        FormatNumber(Products(i).SellingPrice, 2, , , TriState.False) & ",1," & _
                        CStr(Products(i).Barcode1) & "," & CStr(Products(i).BCFactor1) & "," & _
                        CStr(Products(i).Barcode2) & "," & CStr(Products(i).BCFactor2) & "," & _
                        CStr(Products(i).Barcode3) & "," & CStr(Products(i).BCFactor3) & "," & _
                        CStr(Products(i).Barcode4) & "," & CStr(Products(i).BCFactor4) & "," & _
                        CStr(Products(i).Barcode5) & "," & CStr(Products(i).BCFactor5) & "," & _
                        CStr(Products(i).Barcode6) & "," & CStr(Products(i).BCFactor6) & "," & _
                        CStr(Products(i).MinWeight) & "," & CStr(Products(i).MaxWeight) & "," & _
                        CStr(Products(i).OpticWeight) & "," & CStr(Products(i).SizeCode))
                Else
                    ' The short line for other bars also fixes the live flag at 1.
                    afile.WriteLine(Products(i).Code & "," & CStr(Products(i).OpenItems) & "," & CStr(Products(i).OpenUnits) & "," & _
                    CStr(Products(i).TransItems) & "," & CStr(Products(i).TransUnits) & "," & FormatNumber(Products(i).SellingPrice, 2, , , TriState.False) & ",1")
                End If
            End If

        Next
        afile.Flush()
        afile.Close()
        aFIle1.Close()
        ' The temporary copy is removed only after the rewritten file has been flushed and closed.
        If System.IO.File.Exists(filestem & ".tmp") Then
            System.IO.File.Delete(filestem & ".tmp")
        End If
Append_Products_File_End:
        Exit Function
Append_Products_File_Err:
        MsgBox(Err.Description)
        Resume Append_Products_File_End
        Resume Next
    End Function

    ''' <summary>
    ''' With a product code, only that product's line is changed and every other line, the header
    ''' included, is copied byte for byte. With an empty code, the call falls back to a full rewrite
    ''' from memory.
    ''' </summary>
    Public Function Write_Products_File(ByVal barnum As Integer, ByVal thisProductCode As String) As Integer
        On Error GoTo Write_Products_File2_Err
        Dim duff_string As String
        Dim productreference As Long
        If thisProductCode = "" Then
            Return Write_Products_File(barnum)
        Else
            ' FindProduct's result is used as an index into Products, so that in-memory values can
            ' replace parts of the file's line.
            productreference = FindProduct(thisProductCode)
        End If
        Dim feedelement As product_data
        Dim thefile, processfile As System.IO.StreamReader, afile As System.IO.StreamWriter, aline As String
        Dim fid As String, i As Integer
        fid = "\liquor" & Publics.outlet_dir & productsfilestem & CStr(barnum) & ".TXT"
        ' Output goes to a sibling .tmp file, which replaces the original only once the whole file
        ' has been processed.
        afile = System.IO.File.CreateText(fid & ".tmp")
        ' does this match product id
        ' change this part of the file
        ' if not OK copy line, don't touch it
        processfile = System.IO.File.OpenText(fid)
        ' The header starts with a quote, while codes are written unquoted, so the header never
        ' matches and is copied through as it stands.
        Do While Not processfile.EndOfStream
            aline = processfile.ReadLine()
            startpos = 1
            ' A line is matched on its first field, the code, and the comma that ends it.
            If Left(aline, thisProductCode.Length + 1) = thisProductCode & "," Then
                ' The line is parsed into a working record. Most fields keep the values found in
                ' the file; only the live flag, the barcodes and factors, and the weights are
                ' taken from memory.
                feedelement.Code = get_parameter(aline, True, False)
                If barnum = 1 Then
                    feedelement.Description = get_parameter(aline, True, False)
                    feedelement.BinNumber = get_parameter(aline, True, False)
                    feedelement.Vintage = CInt(get_parameter(aline, False, False))
                    feedelement.Section = CInt(get_parameter(aline, False, False))
                    feedelement.Subsection = CInt(get_parameter(aline, False, False))
                    feedelement.SizeDesc = get_parameter(aline, True, False)
                    feedelement.SizeNumber = CInt(get_parameter(aline, False, False))
                    feedelement.UOM = CSng(get_parameter(aline, False, False))
                    ' The stock field is read only to move past it, and it is written back as 0.00
                    ' below.
                    duff_string = CStr(Val(get_parameter(aline, False, False)))
                    feedelement.OpenItems = CInt(get_parameter(aline, False, False))
                    feedelement.OpenUnits = CInt(get_parameter(aline, False, False))
                    feedelement.TransItems = CInt(get_parameter(aline, False, False))
                    feedelement.TransUnits = CInt(get_parameter(aline, False, False))
                    feedelement.SellingPrice = CSng(get_parameter(aline, False, False))
                    feedelement.Live = CBool(get_parameter(aline, False, False))
                    ' The file's value is still parsed first, because each get_parameter call
                    ' advances startpos. Skipping the call would shift every later field.
                    feedelement.Live = Products(productreference).Live
                    feedelement.Barcode1 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.Barcode1 = Products(productreference).Barcode1
                    feedelement.BCFactor1 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.BCFactor1 = Products(productreference).BCFactor1
                    feedelement.Barcode2 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.Barcode2 = Products(productreference).Barcode2
                    feedelement.BCFactor2 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.BCFactor2 = Products(productreference).BCFactor2
                    feedelement.Barcode3 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.Barcode3 = Products(productreference).Barcode3
                    feedelement.BCFactor3 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.BCFactor3 = Products(productreference).BCFactor3
                    feedelement.Barcode4 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.Barcode4 = Products(productreference).Barcode4
                    feedelement.BCFactor4 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.BCFactor4 = Products(productreference).BCFactor4
                    feedelement.Barcode5 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.Barcode5 = Products(productreference).Barcode5
                    feedelement.BCFactor5 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.BCFactor5 = Products(productreference).BCFactor5
                    feedelement.Barcode6 = CLng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.Barcode6 = Products(productreference).Barcode6
                    feedelement.BCFactor6 = CSng(Convert.ToDouble(Val(get_parameter(aline, True, False))))
                    feedelement.BCFactor6 = Products(productreference).BCFactor6
                    feedelement.MinWeight = CLng(get_parameter(aline, False, False))
                    feedelement.MaxWeight = CLng(get_parameter(aline, False, False))
                    feedelement.OpticWeight = CLng(get_parameter(aline, False, False))
                    ' The size code is the last field, so all weights are read first to stay in
                    ' step, and only then replaced with the in-memory values.
                    feedelement.SizeCode = CInt(get_parameter(aline, False, True))
                    feedelement.MinWeight = Products(productreference).MinWeight
                    feedelement.MaxWeight = Products(productreference).MaxWeight
                    feedelement.OpticWeight = Products(productreference).OpticWeight
                    feedelement.CloseItems = 0
                    feedelement.CloseUnits = 0
                    Dim mon As Short
                    ' As in the full rewrite, bar 1 writes the live flag as 1 or 0.
                    If feedelement.Live Then
                        mon = 1
                    Else
                        mon = 0
                    End If
                    afile.WriteLine(feedelement.Code & "," & Chr(34) & feedelement.Description & Chr(34) & "," & Chr(34) & _
                        feedelement.BinNumber & Chr(34) & "," & CStr(feedelement.Vintage) & "," & CStr(feedelement.Section) & _
                        "," & CStr(feedelement.Subsection) & "," & Chr(34) & feedelement.SizeDesc & Chr(34) & "," & CStr(feedelement.SizeNumber) & _
                        "," & CStr(feedelement.UOM) & "," & "0.00," & CStr(feedelement.OpenItems) & "," & CStr(feedelement.OpenUnits) & "," & _
                        CStr(feedelement.TransItems) & "," & CStr(feedelement.TransUnits) & "," & _
                        FormatNumber(feedelement.SellingPrice, 2, , , TriState.False) & "," & CStr(mon) & "," & _
                        CStr(feedelement.Barcode1) & "," & CStr(feedelement.BCFactor1) & "," & _
                        CStr(feedelement.Barcode2) & "," & CStr(feedelement.BCFactor2) & "," & _
                        CStr(feedelement.Barcode3) & "," & CStr(feedelement.BCFactor3) & "," & _
                        CStr(feedelement.Barcode4) & "," & CStr(feedelement.BCFactor4) & "," & _
                        CStr(feedelement.Barcode5) & "," & CStr(feedelement.BCFactor5) & "," & _
                        CStr(feedelement.Barcode6) & "," & CStr(feedelement.BCFactor6) & "," & _
                        CStr(feedelement.MinWeight) & "," & CStr(feedelement.MaxWeight) & "," & _
                        CStr(feedelement.OpticWeight) & "," & CStr(feedelement.SizeCode))
                Else
                    ' Other bars' matching lines keep their counts and price from the file, and
                    ' only the live flag is taken from memory.
                    feedelement.OpenItems = CInt(get_parameter(aline, False, False))
                    feedelement.OpenUnits = CInt(get_parameter(aline, False, False))
                    feedelement.TransItems = CInt(get_parameter(aline, False, False))
                    feedelement.TransUnits = CInt(get_parameter(aline, False, False))
                    feedelement.SellingPrice = CSng(get_parameter(aline, False, False))
                    feedelement.Live = CBool(get_parameter(aline, False, True))
                    ' Here Live is written by CStr as True or False, which the reader's CBool
                    ' accepts.
                    feedelement.Live = Products(productreference).Live
                    feedelement.CloseItems = 0
                    feedelement.CloseUnits = 0
                    afile.WriteLine(feedelement.Code & "," & CStr(feedelement.OpenItems) & "," & CStr(feedelement.OpenUnits) & "," & _
                             CStr(feedelement.TransItems) & "," & CStr(feedelement.TransUnits) & "," & FormatNumber(feedelement.SellingPrice, 2, , , TriState.False) & "," & CStr(feedelement.Live))
                End If
            Else
                ' Lines that do not match are written through exactly as they were read.
                afile.WriteLine(aline)
            End If
        Loop

Write_Products_File2_End:
        ' Both streams must be closed before the files can be deleted or moved.
        afile.Close()
        processfile.Close()
        ' The original is deleted first, because File.Move fails when the target name already
        ' exists.
        System.IO.File.Delete(fid)
        System.IO.File.Move(fid & ".tmp", fid)
        Exit Function
Write_Products_File2_Err:
        MsgBox(Err.Description)
        Resume Write_Products_File2_End
        Resume Next
    End Function

End Module
