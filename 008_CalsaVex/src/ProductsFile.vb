' Products are loaded from and saved to comma-separated text files under "\food" plus outlet_dir,
' one per bar, each with a header line followed by one line per product. read_Products_File fills
' the shared Products array from the bar 1 file, starting at index 1, and sets num_products; the
' writers turn that array back into lines. Each writer either builds its output in a ".tmp" file
' or keeps a ".tmp" copy of the old file, so an error partway through can leave the old contents
' available. Lines are parsed through get_parameter, with the shared startpos reset to 1 before
' each new line.
Imports System.IO
Module ProductsFile
''' <summary>
''' A bar's file name is this stem plus the bar number and ".txt", so bar 1 gives
''' "\hf_products1.txt", the same file that read_Products_File and the one-argument
''' Write_Products_File use.
''' </summary>
Public Const productsfilestem = "\hf_products"
    ''' <summary>
    ''' Returns True only when the file exists, has a header line and declares at most 20000
    ''' records; every other path leaves the default False. Entries above the new num_products are
    ''' not cleared and keep whatever an earlier load put there.
    ''' </summary>
    Public Function read_Products_File() As Boolean
        On Error GoTo err_read_products
        Dim strin As String
        Dim i, recs As Integer
        Dim tempstring As String
        Dim costread As Boolean
        Dim fs As StreamReader
        ' costread stays True unless the record count is too large; it both stops the loop and
        ' decides the return value.
        costread = True
        Products_File = "\food" & outlet_dir & "\hf_products1.txt"
        If File.Exists(Products_File) Then
            fs = File.OpenText(Products_File)
            strin = fs.ReadLine
            If strin Is Nothing Then
                fs.Close()
                MsgBox("No products found", MsgBoxStyle.OkOnly, "CalsaVex Food")
            Else
                ' The header holds seven fields, and only the third, the record count, is kept.
                startpos = 1
                tempstring = get_parameter(strin, True, False)
                tempstring = get_parameter(strin, True, False)
                recs = get_parameter(strin, False, False)
                tempstring = get_parameter(strin, False, False)
                tempstring = get_parameter(strin, False, False)
                tempstring = get_parameter(strin, False, False)
                tempstring = get_parameter(strin, False, True)
                ' The limit matches the upper bound of Products, since records are stored from
                ' index 1.
                If recs <= 20000 Then
                    i = 0
                    ' Reading stops at the declared count or at end of file, whichever comes
                    ' first: with a count of 3 but only 2 product lines, num_products ends as 2,
                    ' and lines past the count are ignored.
                    While fs.Peek >= 0 And costread And i < recs
                        strin = fs.ReadLine
                        i = i + 1
                        startpos = 1
                        ' The field order here must match the lines written by both
                        ' Write_Products_File overloads and by Append_Products_File for bar 1.
                        Products(i).Code = get_parameter(strin, True, False)
                        Products(i).Description = get_parameter(strin, True, False)
                        Products(i).Section = get_parameter(strin, False, False)
                        Products(i).SizeDesc = get_parameter(strin, True, False)
                        Products(i).SizeNumber = Val(get_parameter(strin, False, False))
                        Products(i).Cost = Val(get_parameter(strin, False, False))
                        Products(i).OpenItems = Val(get_parameter(strin, False, False))
                        Products(i).OpenUnits = get_parameter(strin, False, False)
                        Products(i).Live = get_parameter(strin, False, False)
                        Products(i).Barcode1 = Val(get_parameter(strin, True, False))
                        Products(i).BCFactor1 = Val(get_parameter(strin, True, False))
                        Products(i).Barcode2 = Val(get_parameter(strin, True, False))
                        Products(i).BCFactor2 = Val(get_parameter(strin, True, False))
                        Products(i).Barcode3 = Val(get_parameter(strin, True, False))
                        Products(i).BCFactor3 = Val(get_parameter(strin, True, False))
                        Products(i).Barcode4 = Val(get_parameter(strin, True, False))
                        Products(i).BCFactor4 = Val(get_parameter(strin, True, False))
                        Products(i).Barcode5 = Val(get_parameter(strin, True, False))
                        Products(i).BCFactor5 = Val(get_parameter(strin, True, False))
                        Products(i).Barcode6 = Val(get_parameter(strin, True, False))
                        Products(i).BCFactor6 = Val(get_parameter(strin, True, False))
                        Products(i).SizeCode = Val(get_parameter(strin, False, True))
                        ' Closing counts are not stored in the file, so each load starts them at
                        ' zero.
                        Products(i).CloseItems = 0
                        Products(i).CloseUnits = 0

                    End While
                    num_products = i
                Else
                    MsgBox("The number of products in the file (" & recs & ") exceeds the maximum of " & 20000, MsgBoxStyle.OkOnly, "CalsaVex Food")
                    costread = False
                    fs.Close()
                End If
                If costread Then
                    fs.Close()
                    read_Products_File = True
                End If
            End If
        Else
            MsgBox("Products file " & Products_File & " not found.", MsgBoxStyle.OkOnly, "CalsaVex Food")
        End If

exit_read_products:
        Exit Function
err_read_products:
        ' i is the index of the record being parsed when the error happened, or 0 if the header
        ' failed, so the description shown helps locate the line.
        MsgBox(Err.Description & Chr(13) & Products(i).Description)
        If Not fs Is Nothing Then fs.Close()
        Resume exit_read_products
        Resume Next
    End Function

    ''' <summary>
    ''' Rewrites the whole bar 1 file from Products(1) to Products(num_products); barnum only picks
    ''' the bar name placed in the header.
    ''' </summary>
    Public Function Write_Products_File(ByVal barnum As Integer) As Integer
        On Error GoTo err_write_products
        Dim i As Integer
        Dim write_onfixed As Short
        Dim t As StreamWriter
        Products_File = "\food" & outlet_dir & "\hf_products1.txt"
        t = System.IO.File.CreateText(Products_File & ".tmp")
        With t
            ' The header fields are outlet name, bar name, product count and five zeros, and
            ' read_Products_File uses only the count.
            .WriteLine(Chr(34) & outlet_name & Chr(34) & "," & Chr(34) & Bars(barnum).Bar_Name & Chr(34) & "," & num_products & ",0,0,0,0,0")
            For i = 1 To num_products
                ' Live is written as 1 or 0 rather than as True or False.
                If Products(i).Live Then
                    write_onfixed = 1
                Else
                    write_onfixed = 0
                End If
                t.WriteLine(Products(i).Code & "," & Chr(34) & Products(i).Description & Chr(34) & "," & Products(i).Section & "," & Chr(34) & Products(i).SizeDesc & Chr(34) & "," & Products(i).SizeNumber & "," & Products(i).Cost & "," & Products(i).OpenItems & "," & Products(i).OpenUnits & "," & write_onfixed & "," & Products(i).Barcode1 & "," & Products(i).BCFactor1 & "," & Products(i).Barcode2 & "," & Products(i).BCFactor2 & "," & Products(i).Barcode3 & "," & Products(i).BCFactor3 & "," & Products(i).Barcode4 & "," & Products(i).BCFactor4 & "," & Products(i).Barcode5 & "," & Products(i).BCFactor5 & "," & Products(i).Barcode6 & "," & Products(i).BCFactor6 & "," & Products(i).SizeCode)
            Next
        End With
        t.Close()
        If System.IO.File.Exists(Products_File) Then
            ' The old file is deleted only once the new one is complete, as File.Move needs the
            ' target gone.
            System.IO.File.Delete(Products_File)
        End If
        System.IO.File.Move(Products_File & ".tmp", Products_File)

exit_write_products:
        Exit Function
err_write_products:
        MsgBox(Err.Description)
        If Not t Is Nothing Then t.Close()
        Resume exit_write_products
        Resume Next
    End Function
    ''' <summary>
    ''' Rewrites one bar's file with a fresh header, keeps every product line from the old file,
    ''' then appends a line for each in-memory product whose code equals productcode. Nothing
    ''' happens if the bar file does not exist.
    ''' </summary>
    Public Function Append_Products_File(ByVal bar_number As Integer, ByVal productcode As String)
        On Error GoTo err_append_products
        Dim i As Integer
        Dim thisline As String
        Dim fs As StreamReader
        Dim t As StreamWriter
        Dim bar_loc As String
        bar_loc = New String("\food" & outlet_dir & productsfilestem & bar_number)
        If File.Exists(bar_loc & ".txt") Then
            ' A .tmp file still there from an earlier run is overwritten.
            System.IO.File.Copy(bar_loc & ".txt", bar_loc & ".tmp", True)
            fs = File.OpenText(bar_loc & ".tmp")
        Else
            Exit Function
        End If
        ' Opening a StreamWriter on the path truncates the .txt file, so from here the old
        ' contents exist only in the .tmp copy being read.
        t = New StreamWriter(bar_loc & ".txt")
        With t

            thisline = Chr(34) & outlet_name & Chr(34)
            thisline = thisline & "," & Chr(34) & Bars(bar_number).Bar_Name & Chr(34)
            thisline = thisline & "," & num_products
            thisline = thisline & "," & num_bars
            thisline = thisline & "," & 0 & "," & 0 & "," & 0 & "," & 4
            .WriteLine(thisline)
            ' The old header is skipped, so only its product lines are carried over below the new
            ' header.
            fs.ReadLine() 'First record just gets ignored here
            .Write(fs.ReadToEnd)

            fs.Close()
            For i = 1 To num_products
                If Products(i).Code = productcode Then
                    ' Bar 1 gets the full record, with the cost written as 0.00 and Live as 1; any
                    ' other bar gets only code, open items, open units and 1.
                    If bar_number <> 1 Then
                        .WriteLine(Products(i).Code & "," & Products(i).OpenItems & "," & Products(i).OpenUnits & ",1")
                    Else
                        .WriteLine(Products(i).Code & "," & Chr(34) & Products(i).Description & Chr(34) & "," & Products(i).Section & "," & Chr(34) & Products(i).SizeDesc & Chr(34) & "," & Products(i).SizeNumber & ",0.00," & Products(i).OpenItems & "," & Products(i).OpenUnits & ",1," & Products(i).Barcode1 & "," & Products(i).BCFactor1 & "," & Products(i).Barcode2 & "," & Products(i).BCFactor2 & "," & Products(i).Barcode3 & "," & Products(i).BCFactor3 & "," & Products(i).Barcode4 & "," & Products(i).BCFactor4 & "," & Products(i).Barcode5 & "," & Products(i).BCFactor5 & "," & Products(i).Barcode6 & "," & Products(i).BCFactor6 & "," & Products(i).SizeCode)
                    End If
                End If
            Next
        End With
        t.Flush()
        t.Close()
        ' The .tmp copy is removed only after the new file is closed; on error it is copied back
        ' instead.
        If System.IO.File.Exists(bar_loc & ".tmp") Then
            System.IO.File.Delete(bar_loc & ".tmp")
        End If

exit_append_products:
        Exit Function
err_append_products:
        MsgBox(Err.Description)
        If Not fs Is Nothing Then fs.Close()
        If Not t Is Nothing Then
            ' The .tmp copy still holds the file as it was before this append.
            t.Close()
            System.IO.File.Copy(bar_loc & ".tmp", bar_loc & ".txt", True)
        End If
        If System.IO.File.Exists(bar_loc & ".tmp") Then System.IO.File.Delete(bar_loc & ".tmp")
        Resume exit_append_products
        Resume Next
    End Function

    ''' <summary>
    ''' Updates one product's line in one bar's file, keeping most fields as the file holds them but
    ''' taking Live and the barcode fields from the in-memory product. An empty code rewrites the
    ''' whole bar 1 file through the single-argument overload instead.
    ''' </summary>
    Public Function Write_Products_File(ByVal barnum As Integer, ByVal thisProductCode As String) As Integer
        On Error GoTo Write_Err
        Dim thisrecord As String
        Dim write_onfixed As Short
        Dim foundpos As Long
        If thisProductCode = "" Then
            Write_Products_File = Write_Products_File(barnum)
            Exit Function
        Else
            ' FindProduct gives the product's index in Products, which supplies the in-memory Live
            ' and barcode values used below.
            foundpos = FindProduct(thisProductCode)
        End If

        Dim fs As StreamReader
        Dim t As StreamWriter
        Dim temp As Product_Data
        Dim strin, Bar_loc As String
        Bar_loc = "\food" & outlet_dir & productsfilestem & barnum & ".txt"
        t = File.CreateText(Bar_loc & ".tmp")
        ' Every line, including the header, is copied unchanged unless it starts with the code
        ' followed by a comma.
        fs = File.OpenText(Bar_loc)
        While Not fs.EndOfStream
            strin = fs.ReadLine
            startpos = 1
            ' Matching takes the whole code up to its comma, so a line whose code only starts
            ' with this code, such as "123" for "12", does not count as a match.
            If Left(strin, thisProductCode.Length + 1) = thisProductCode & "," Then
                temp.Code = get_parameter(strin, True, False)
                ' Bar 1 lines carry the full record; other bars hold only code, open items, open
                ' units and the Live flag.
                If barnum = 1 Then
                    temp.Description = get_parameter(strin, True, False)
                    temp.Section = get_parameter(strin, False, False)
                    temp.SizeDesc = get_parameter(strin, True, False)
                    temp.SizeNumber = get_parameter(strin, False, False)
                    temp.Cost = get_parameter(strin, False, False)
                    temp.OpenItems = get_parameter(strin, False, False)
                    temp.OpenUnits = get_parameter(strin, False, False)
                    ' Live and each barcode and factor are still read from the line, which keeps
                    ' the parse in step with the field order, and each is then replaced by the
                    ' value from Products(foundpos).
                    temp.Live = get_parameter(strin, False, False)
                    temp.Live = Products(foundpos).Live
                    temp.Barcode1 = Val(get_parameter(strin, True, False))
                    temp.Barcode1 = Products(foundpos).Barcode1
                    temp.BCFactor1 = Val(get_parameter(strin, True, False))
                    temp.BCFactor1 = Products(foundpos).BCFactor1
                    temp.Barcode2 = Val(get_parameter(strin, True, False))
                    temp.Barcode2 = Products(foundpos).Barcode2
                    temp.BCFactor2 = Val(get_parameter(strin, True, False))
                    temp.BCFactor2 = Products(foundpos).BCFactor2
                    temp.Barcode3 = Val(get_parameter(strin, True, False))
                    temp.Barcode3 = Products(foundpos).Barcode3
                    temp.BCFactor3 = Val(get_parameter(strin, True, False))
                    temp.BCFactor3 = Products(foundpos).BCFactor3
                    temp.Barcode4 = Val(get_parameter(strin, True, False))
                    temp.Barcode4 = Products(foundpos).Barcode4
                    temp.BCFactor4 = Val(get_parameter(strin, True, False))
                    temp.BCFactor4 = Products(foundpos).BCFactor4
                    temp.Barcode5 = Val(get_parameter(strin, True, False))
                    temp.Barcode5 = Products(foundpos).Barcode5
                    temp.BCFactor5 = Val(get_parameter(strin, True, False))
                    temp.BCFactor5 = Products(foundpos).BCFactor5
                    temp.Barcode6 = Val(get_parameter(strin, True, False))
                    temp.Barcode6 = Products(foundpos).Barcode6
                    temp.BCFactor6 = Val(get_parameter(strin, True, False))
                    temp.BCFactor6 = Products(foundpos).BCFactor6
                    temp.SizeCode = get_parameter(strin, False, True)
                    temp.CloseItems = 0
                    temp.CloseUnits = 0
                    If temp.Live Then
                        write_onfixed = 1
                    Else
                        write_onfixed = 0
                    End If
                    ' Live goes out as 1 or 0, the same as in the full-file writer.
                    t.WriteLine(temp.Code & "," & Chr(34) & temp.Description & Chr(34) & "," & temp.Section & "," & Chr(34) & temp.SizeDesc & Chr(34) & "," & temp.SizeNumber & "," & temp.Cost & "," & temp.OpenItems & "," & temp.OpenUnits & "," & write_onfixed & "," & temp.Barcode1 & "," & temp.BCFactor1 & "," & temp.Barcode2 & "," & temp.BCFactor2 & "," & temp.Barcode3 & "," & temp.BCFactor3 & "," & temp.Barcode4 & "," & temp.BCFactor4 & "," & temp.Barcode5 & "," & temp.BCFactor5 & "," & temp.Barcode6 & "," & temp.BCFactor6 & "," & temp.SizeCode)
                Else
                    temp.OpenItems = get_parameter(strin, False, False)
                    temp.OpenUnits = get_parameter(strin, False, False)
                    temp.Live = get_parameter(strin, False, True)
                    temp.Live = Products(foundpos).Live
                    temp.CloseItems = 0
                    temp.CloseUnits = 0
                    ' temp.Live is concatenated as a Boolean here, so the line ends in True or
                    ' False rather than 1 or 0.
                    t.WriteLine(temp.Code & "," & temp.OpenItems & "," & temp.OpenUnits & "," & temp.Live)
                End If
            Else
                t.WriteLine(strin)
            End If
        End While
        t.Close()
        fs.Close()
        ' As in the full write, the finished .tmp replaces the original only after both streams
        ' are closed.
        System.IO.File.Delete(Bar_loc)
        System.IO.File.Move(Bar_loc & ".tmp", Bar_loc)
' Reached both at end of file and from the error handler; the file swap above runs only at end
' of file.
err_write_product:
        Exit Function
Write_Err:
        MsgBox(Err.Description)
        If Not t Is Nothing Then t.Close()
        If Not fs Is Nothing Then fs.Close()
        ' The original file is kept and the partial copy removed, unless the original is already gone.
        If System.IO.File.Exists(Bar_loc) Then System.IO.File.Delete(Bar_loc & ".tmp")
        Resume err_write_product
        Resume Next
    End Function

End Module
