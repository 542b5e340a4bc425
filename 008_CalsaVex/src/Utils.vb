''' <summary>
''' Manages the six barcode slots held by each entry of the shared Products array, each slot paired
''' with a quantity factor. A barcode can go into the first empty slot, or all six slots can be
''' replaced as a set. A barcode can also be looked up for its factor, or found in another outlet's
''' product file and either copied to a local product or imported with that product. A slot value of
''' 0 means empty throughout. Paths that change Products then write change records, save the
''' products files and copy to backup before asking the main form to show the product, and imports
''' run checkImportBarcodes to warn when a barcode already belongs to another local product.
''' </summary>
Module Utils
    ''' <summary>
    ''' True when at least one of the six slots holds 0, which means AssignBarcode will find room;
    ''' Or evaluates all six comparisons, which does no harm here.
    ''' </summary>
    Function HasFreeBarcode(ByVal item As Integer) As Boolean
        Return Products(item).Barcode1 = 0 Or Products(item).Barcode2 = 0 Or Products(item).Barcode3 = 0 _
            Or Products(item).Barcode4 = 0 Or Products(item).Barcode5 = 0 Or Products(item).Barcode6 = 0
    End Function

    ''' <summary>
    ''' Stores barcode in the first empty slot of Products(item) with its factor and returns True,
    ''' or returns False without changes when all six slots are taken. A factor of 0 means the user
    ''' is asked for one. barcode must be numeric text because it is stored through CLng.
    ''' </summary>
    Function AssignBarcode(ByVal item As Integer, _
                           ByVal barcode As String, _
                           ByVal factor As Single) As Boolean
        Dim Saved As Boolean = False
        Dim input As String
        Dim b1 As TextInput

        ' Keeps showing the factor dialog until the answer is blank, which means 1.0, or a
        ' positive number. For example "6" gives a factor of 6, while "0", "-2" or "abc" show the
        ' error and ask again.
        If factor = 0 Then
            Dim finished As Boolean = False

            factor = 1.0
            b1 = New TextInput("Barcode factor", "1.0", True)
            Do While finished = False
                b1.ShowDialog()
                input = Trim(b1.result)
                If input = "" Then
                    finished = True
                    factor = 1.0
                ElseIf IsNumeric(input) AndAlso Val(input) > 0 Then
                    finished = True
                    factor = CSng(Val(input))
                End If
                If finished = False Then
                    MsgBox("Factor must be a positive number", MsgBoxStyle.Exclamation, "Error")
                    ' A fresh dialog is made for each retry, with its default text back at 1.0,
                    ' and the old one is disposed first.
                    b1.Dispose()
                    b1 = New TextInput("Barcode factor", "1.0", True)
                End If
            Loop
            b1.Dispose()
            b1 = Nothing
        End If

        ' Slots are tried in order 1 to 6 and only the first empty one is filled. With slots 1 and
        ' 2 in use and slot 3 at 0, the barcode lands in slot 3 and slots 4 to 6 are untouched.
        If Products(item).Barcode1 = 0 Then
            Products(item).Barcode1 = CLng(barcode)
            Products(item).BCFactor1 = factor
            Saved = True
        ElseIf Products(item).Barcode2 = 0 Then
            Products(item).Barcode2 = CLng(barcode)
            Products(item).BCFactor2 = factor
            Saved = True
        ElseIf Products(item).Barcode3 = 0 Then
            Products(item).Barcode3 = CLng(barcode)
            Products(item).BCFactor3 = factor
            Saved = True
        ElseIf Products(item).Barcode4 = 0 Then
            Products(item).Barcode4 = CLng(barcode)
            Products(item).BCFactor4 = factor
            Saved = True
        ElseIf Products(item).Barcode5 = 0 Then
            Products(item).Barcode5 = CLng(barcode)
            Products(item).BCFactor5 = factor
            Saved = True
        ElseIf Products(item).Barcode6 = 0 Then
            Products(item).Barcode6 = CLng(barcode)
            Products(item).BCFactor6 = factor
            Saved = True
        End If
        ' Nothing is written when no slot was free. The change record is written before the full
        ' products file is rewritten and backed up, and the main form is refreshed last so it
        ' shows the saved product.
        If Saved Then
            write_Changes_File_BC(item)
            Write_Products_File(1)

            copy_files_to_backup(outlet_id, "A"c, False)
            My.Forms.Main.Process_ProdCode(Products(item).Code)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces all six barcode and factor pairs of Products(item) with those in prodinfo, so a 0
    ''' in prodinfo clears that slot. Returns True when saving succeeds.
    ''' </summary>
    Function AssignAllBarcodes(ByVal item As Integer, ByVal prodinfo As product_data) As Boolean
        Dim Saved As Boolean = False
        Dim return_value As Boolean = False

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

        ' Any exception from saving is shown in full and turned into False. The new barcodes stay
        ' in Products even then, because the copy above is not undone.
        Try
            write_Changes_File_BC(item)
            Write_Products_File(1)

            copy_files_to_backup(outlet_id, "A"c, False)
            My.Forms.Main.Process_ProdCode(Products(item).Code)
            return_value = True
        Catch ex As Exception
            MsgBox(ex.ToString)
            return_value = False
        End Try
        Return return_value

    End Function

    ''' <summary>
    ''' Looks through another outlet's product file for a line carrying barcode in any of its six
    ''' barcode columns. The user can then copy that line's barcodes onto the local product with the
    ''' same code, or import the product as new. Returns True once a change has been saved,
    ''' otherwise False; showerrors decides whether a runtime error is shown first.
    ''' </summary>
    Function searchOutlet(ByVal outlet As Integer, _
                          ByVal barcode As String, _
                          ByVal showerrors As Boolean) _
        As Boolean

        ' Any runtime error goes to dberror, including a missing outlet file or a non-numeric
        ' field passed to CInt, CLng or CSng. A product still being added when the error occurs is
        ' dropped; other changes made to Products before the error are kept.
        On Error GoTo dberror
        Dim fileloc As String
        Dim cfgloc As String
        Dim iostream As System.IO.StreamReader = Nothing
        Dim linein As String
        Dim parts() As String
        Dim x As Integer
        Dim out_num As Long
        Dim prod_index As Integer
        Dim prod_code As String
        Dim exit_loop As Boolean
        Dim tempstring As String
        Dim found_out_prod As Boolean = False
        Dim adding_product As Boolean = False
        Dim outlet_name As String = ""
        Dim empty As Date
        Dim bc_factor As Single

        ' Paths are built from the outlet number and start at the root of the current drive;
        ' outlet 3 reads \food/out3/hf_products1.txt and \food/out3/hf_config.txt.
        tempstring = outlet.ToString
        fileloc = "\food/out" & tempstring & "/hf_products1.txt"
        cfgloc = "\food/out" & tempstring & "/hf_config.txt"

        ' The function name serves as the result flag throughout, and the loop below stops as soon
        ' as it becomes True.
        searchOutlet = False
        iostream = New System.IO.StreamReader(fileloc)
        Do While iostream.EndOfStream = False
            linein = iostream.ReadLine
            parts = linein.Split(","c)
            ' Lines with fewer than 21 comma-separated fields are skipped. Fields are compared as
            ' text, so the barcode must match the file's spelling exactly. The per-line flags are
            ' reset for each line.
            If parts.Length >= 21 Then
                exit_loop = False
                bc_factor = 0
                found_out_prod = False
                If parts(bc_codes.bc1) = barcode Or _
                    parts(bc_codes.bc2) = barcode Or _
                    parts(bc_codes.bc3) = barcode Or _
                    parts(bc_codes.bc4) = barcode Or _
                    parts(bc_codes.bc5) = barcode Or _
                    parts(bc_codes.bc6) = barcode Then
                    prod_code = parts(cp_codes.code)
                    ' A matching line with a blank product code is ignored. The outlet's name and
                    ' number come from its config file and are used only in the messages below.
                    If prod_code <> "" Then
                        read_Config_File_Topline(cfgloc, outlet_name, out_num, empty, empty)

                        ' Local products are searched by code from index 1 to num_products. On a
                        ' Yes, Exit For leaves prod_index on the matching product, which the
                        ' message after the loop relies on.
                        For prod_index = 1 To num_products
                            If Products(prod_index).Code = prod_code Then
                                found_out_prod = True
                                ' Quotes are stripped from the file's description and size text
                                ' before they are shown or stored.
                                If MsgBox("Product " & parts(cp_codes.descrip).Replace("""", "") & _
                                    " (" & parts(cp_codes.sizedesc).Replace("""", "") & _
                                    ") in outlet " & outlet_name & " has this barcode, and" & _
                                    " it's product code matches " & Products(prod_index).Description & _
                                    " (" & Products(prod_index).SizeDesc & _
                                    ") in this outlet. Copy barcodes to this product?", _
                                    MsgBoxStyle.YesNo, "Assign barcode?") = MsgBoxResult.Yes Then
                                    ' Val is used here as in the import branches, so blank
                                    ' fields become 0, an empty slot.
                                    Products(prod_index).Barcode1 = CLng(Val(parts(bc_codes.bc1)))
                                    Products(prod_index).BCFactor1 = CSng(Val(parts(bc_codes.bcfact1)))
                                    Products(prod_index).Barcode2 = CLng(Val(parts(bc_codes.bc2)))
                                    Products(prod_index).BCFactor2 = CSng(Val(parts(bc_codes.bcfact2)))
                                    Products(prod_index).Barcode3 = CLng(Val(parts(bc_codes.bc3)))
                                    Products(prod_index).BCFactor3 = CSng(Val(parts(bc_codes.bcfact3)))
                                    Products(prod_index).Barcode4 = CLng(Val(parts(bc_codes.bc4)))
                                    Products(prod_index).BCFactor4 = CSng(Val(parts(bc_codes.bcfact4)))
                                    Products(prod_index).Barcode5 = CLng(Val(parts(bc_codes.bc5)))
                                    Products(prod_index).BCFactor5 = CSng(Val(parts(bc_codes.bcfact5)))
                                    Products(prod_index).Barcode6 = CLng(Val(parts(bc_codes.bc6)))
                                    Products(prod_index).BCFactor6 = CSng(Val(parts(bc_codes.bcfact6)))

                                    ' This is the same save sequence as in AssignBarcode.
                                    ' checkImportBarcodes only warns, and its result does not undo
                                    ' the copy.
                                    write_Changes_File_BC(prod_index)
                                    Write_Products_File(1)
                                    copy_files_to_backup(outlet_id, "A"c, False)

                                    searchOutlet = True
                                    checkImportBarcodes(Products(prod_index))
                                    My.Forms.Main.Process_ProdCode(Products(prod_index).Code)
                                    searchOutlet = True
                                    Exit For
                                End If
                            End If
                        Next prod_index

                        ' There are three outcomes. Either the barcodes were copied, or a local
                        ' product with this code exists but the user declined, so an import needs
                        ' a new code from FindProducts.get_new_code. Otherwise no local product
                        ' has this code, and it is imported under the outlet's own code.
                        If found_out_prod And searchOutlet Then
                            MsgBox("Assigned barcode to " & Products(prod_index).Description & _
                                " (" & Products(prod_index).SizeDesc & ") found in outlet " & _
                                outlet_name & "(" & out_num & ")", _
                                MsgBoxStyle.Information, "Barcode assigned")
                            last_product_code = Products(prod_index).Code
                            My.Forms.Main.Process_ProdCode(last_product_code)
                        ElseIf found_out_prod Then
                            If MsgBox("Import " & parts(cp_codes.code) & " " & _
                                parts(cp_codes.descrip).Replace("""", "") & " (" & _
                                parts(cp_codes.sizedesc).Replace("""", "") & _
                                ") from outlet " & outlet_name & "(" & out_num & _
                                ") using a generated product code?", _
                                MsgBoxStyle.YesNo, "Import product") = MsgBoxResult.Yes Then
                                ' The import happens only while there is room below MAX_PRODS;
                                ' otherwise nothing is added and scanning moves on to the next
                                ' line. num_products is raised first, and adding_product marks the
                                ' span in which a CInt or CSng failure on a field is rolled back
                                ' by the handler.
                                If num_products < MAX_PRODS Then
                                    num_products += 1
                                    adding_product = True
                                    Products(num_products).Code = FindProducts.get_new_code()
                                    Products(num_products).Description = parts(cp_codes.descrip).Replace("""", "")
                                    Products(num_products).Section = CInt(parts(cp_codes.sect))
                                    Products(num_products).SizeDesc = parts(cp_codes.sizedesc).Replace("""", "")
                                    Products(num_products).SizeNumber = CInt(parts(cp_codes.sizenum))
                                    Products(num_products).Cost = CSng(parts(cp_codes.cost))
                                    ' Open and close counts start at 0 and the product is marked
                                    ' live. Barcode fields go through Val, so a blank field
                                    ' becomes an empty slot.
                                    Products(num_products).OpenItems = 0
                                    Products(num_products).OpenUnits = 0
                                    Products(num_products).Live = True
                                    Products(num_products).Barcode1 = CLng(Val(parts(bc_codes.bc1)))
                                    Products(num_products).BCFactor1 = CSng(Val(parts(bc_codes.bcfact1)))
                                    Products(num_products).Barcode2 = CLng(Val(parts(bc_codes.bc2)))
                                    Products(num_products).BCFactor2 = CSng(Val(parts(bc_codes.bcfact2)))
                                    Products(num_products).Barcode3 = CLng(Val(parts(bc_codes.bc3)))
                                    Products(num_products).BCFactor3 = CSng(Val(parts(bc_codes.bcfact3)))
                                    Products(num_products).Barcode4 = CLng(Val(parts(bc_codes.bc4)))
                                    Products(num_products).BCFactor4 = CSng(Val(parts(bc_codes.bcfact4)))
                                    Products(num_products).Barcode5 = CLng(Val(parts(bc_codes.bc5)))
                                    Products(num_products).BCFactor5 = CSng(Val(parts(bc_codes.bcfact5)))
                                    Products(num_products).Barcode6 = CLng(Val(parts(bc_codes.bc6)))
                                    Products(num_products).BCFactor6 = CSng(Val(parts(bc_codes.bcfact6)))
                                    Products(num_products).SizeCode = CInt(parts(cp_codes.sizecode))
                                    Products(num_products).CloseItems = 0
                                    Products(num_products).CloseUnits = 0
                                    adding_product = False

                                    checkImportBarcodes(Products(num_products))

                                    ' Append_Products_File is called for each x from 0 through
                                    ' num_bars inclusive, which is num_bars + 1 calls, before the
                                    ' change records, audit entry and backup are written.
                                    For x = 0 To num_bars
                                        Append_Products_File(x, Products(num_products).Code)
                                    Next x

                                    write_Changes_File_AP(Products(num_products).Code, _
                                                          Products(num_products).Description, _
                                                          Products(num_products).Section, _
                                                          Products(num_products).SizeDesc, _
                                                          Products(num_products).SizeNumber, _
                                                          "0.00", _
                                                          Products(num_products).SizeCode)
                                    write_Changes_File_BC(num_products)
                                    write_AuditTrail_File("Add Product - " & _
                                                          Products(num_products).Description)
                                    copy_files_to_backup(outlet_id, "A"c, False)
                                    My.Forms.Main.Process_ProdCode(Products(num_products).Code)
                                    last_product_code = Products(num_products).Code
                                    searchOutlet = True
                                End If
                            End If
                        Else
                            ' This import matches the one above except that the outlet's product
                            ' code is kept, so last_product_code can be taken straight from the
                            ' file line.
                            If MsgBox("Import " & parts(cp_codes.code) & " " & _
                                parts(cp_codes.descrip).Replace("""", "") & " (" & _
                                parts(cp_codes.sizedesc).Replace("""", "") & _
                                ") from outlet " & outlet_name & "(" & out_num & ")?", _
                                MsgBoxStyle.YesNo, "Import product") = MsgBoxResult.Yes Then
                                If num_products < MAX_PRODS Then
                                    num_products += 1
                                    adding_product = True
                                    Products(num_products).Code = parts(cp_codes.code)
                                    Products(num_products).Description = parts(cp_codes.descrip).Replace("""", "")
                                    Products(num_products).Section = CInt(parts(cp_codes.sect))
                                    Products(num_products).SizeDesc = parts(cp_codes.sizedesc).Replace("""", "")
                                    Products(num_products).SizeNumber = CInt(parts(cp_codes.sizenum))
                                    Products(num_products).Cost = CSng(parts(cp_codes.cost))
                                    Products(num_products).OpenItems = 0
                                    Products(num_products).OpenUnits = 0
                                    Products(num_products).Live = True
                                    Products(num_products).Barcode1 = CLng(Val(parts(bc_codes.bc1)))
                                    Products(num_products).BCFactor1 = CSng(Val(parts(bc_codes.bcfact1)))
                                    Products(num_products).Barcode2 = CLng(Val(parts(bc_codes.bc2)))
                                    Products(num_products).BCFactor2 = CSng(Val(parts(bc_codes.bcfact2)))
                                    Products(num_products).Barcode3 = CLng(Val(parts(bc_codes.bc3)))
                                    Products(num_products).BCFactor3 = CSng(Val(parts(bc_codes.bcfact3)))
                                    Products(num_products).Barcode4 = CLng(Val(parts(bc_codes.bc4)))
                                    Products(num_products).BCFactor4 = CSng(Val(parts(bc_codes.bcfact4)))
                                    Products(num_products).Barcode5 = CLng(Val(parts(bc_codes.bc5)))
                                    Products(num_products).BCFactor5 = CSng(Val(parts(bc_codes.bcfact5)))
                                    Products(num_products).Barcode6 = CLng(Val(parts(bc_codes.bc6)))
                                    Products(num_products).BCFactor6 = CSng(Val(parts(bc_codes.bcfact6)))
                                    Products(num_products).SizeCode = CInt(parts(cp_codes.sizecode))
                                    Products(num_products).CloseItems = 0
                                    Products(num_products).CloseUnits = 0
                                    adding_product = False

                                    checkImportBarcodes(Products(num_products))

                                    ' As in the other import, this runs once for each x from 0
                                    ' through num_bars.
                                    For x = 0 To num_bars
                                        Append_Products_File(x, Products(num_products).Code)
                                    Next x
                                    write_Changes_File_AP(Products(num_products).Code, _
                                                          Products(num_products).Description, _
                                                          Products(num_products).Section, _
                                                          Products(num_products).SizeDesc, _
                                                          Products(num_products).SizeNumber, _
                                                          "0.00", _
                                                          Products(num_products).SizeCode)
                                    write_Changes_File_BC(num_products)
                                    write_AuditTrail_File("Add Product - " & _
                                                          Products(num_products).Description)
                                    copy_files_to_backup(outlet_id, "A"c, False)
                                    last_product_code = parts(cp_codes.code)
                                    My.Forms.Main.Process_ProdCode(last_product_code)
                                    searchOutlet = True
                                End If
                            End If
                        End If
                    End If
                End If
                ' If the user declines every prompt, the result stays False and scanning goes on,
                ' so a later line with the same barcode is offered too.
                If searchOutlet = True Then Exit Do
            End If
        Loop

        ' The Return keeps the normal path from falling into the error handler below.
        iostream.Close()
        Return searchOutlet
dberror:
        ' showerrors only controls the message. The stream is closed and the error cleared either
        ' way, and this path always returns False.
        If showerrors Then MsgBox(Err.Description)
        If iostream IsNot Nothing Then iostream.Close()
        If adding_product Then num_products -= 1
        Err.Clear()
        Return False
    End Function

    ''' <summary>
    ''' Returns the factor stored beside whichever of the six slots holds barcode, checking slot 1
    ''' first, or 1 when no slot matches. The barcode text is converted implicitly for comparison
    ''' with the stored Long values. Example: with Barcode2 = 5012345 and BCFactor2 = 12, "5012345"
    ''' gives 12, and an unknown barcode gives 1.
    ''' </summary>
    Function GetBCFactor(ByVal pindex As Integer, _
                         ByVal barcode As String) As Single
        If Products(pindex).Barcode1 = barcode Then
            Return Products(pindex).BCFactor1
        ElseIf Products(pindex).Barcode2 = barcode Then
            Return Products(pindex).BCFactor2
        ElseIf Products(pindex).Barcode3 = barcode Then
            Return Products(pindex).BCFactor3
        ElseIf Products(pindex).Barcode4 = barcode Then
            Return Products(pindex).BCFactor4
        ElseIf Products(pindex).Barcode5 = barcode Then
            Return Products(pindex).BCFactor5
        ElseIf Products(pindex).Barcode6 = barcode Then
            Return Products(pindex).BCFactor6
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' True when every character of letterChar is an ASCII letter, digit or underscore (ECMAScript
    ''' mode limits \w to these), a space, a period or an asterisk. Inside the brackets the
    ''' asterisks are literal characters, not repeats. So "Cola 1.5" passes, while "A-B" and "Café"
    ''' fail.
    ''' </summary>
    Function isAlpha(ByVal letterChar As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(letterChar, "^[\w*_* *\.*]*$", System.Text.RegularExpressions.RegexOptions.ECMAScript)
    End Function

    ''' <summary>
    ''' Wraps the six barcodes, with the code and description, in a new product_data so the other
    ''' overload can check them. Factors and other fields keep their defaults, and that check does
    ''' not read them.
    ''' </summary>
    Function checkImportBarcodes(ByVal prod_code As String, _
                                 ByVal prod_desc As String, _
                                 ByVal bc1 As Long, _
                                 ByVal bc2 As Long, _
                                 ByVal bc3 As Long, _
                                 ByVal bc4 As Long, _
                                 ByVal bc5 As Long, _
                                 ByVal bc6 As Long) As Boolean
        Dim p As New product_data

        p.Code = prod_code
        p.Description = prod_desc
        p.Barcode1 = bc1
        p.Barcode2 = bc2
        p.Barcode3 = bc3
        p.Barcode4 = bc4
        p.Barcode5 = bc5
        p.Barcode6 = bc6

        Return checkImportBarcodes(p)
    End Function


    ''' <summary>
    ''' Returns True only when none of the non-zero barcodes of selected_prod already belongs to a
    ''' different local product. At the first conflict it shows which product holds the barcode and
    ''' exits, returning the default False, so later slots are not checked.
    ''' </summary>
    Function checkImportBarcodes(ByVal selected_prod As product_data) As Boolean

        Dim barcode As Long
        Dim cont As Boolean = False

        ' A Long used as a condition is True when non-zero, so empty slots are skipped.
        If selected_prod.Barcode1 Then
            barcode = FindBarcode(CStr(selected_prod.Barcode1))
            ' FindBarcode's result is used as an index into Products. And is bitwise here between
            ' a Long and a Boolean, with True becoming -1. For index 7 and differing codes, 7 And
            ' -1 is 7, which is non-zero, so the message shows. When the codes are equal, 7 And 0
            ' is 0 and the barcode is accepted as the product's own.
            If barcode And selected_prod.Code <> Products(CInt(barcode)).Code Then
                MsgBox("Product" & vbNewLine & _
                       selected_prod.Code & " " & _
                       selected_prod.Description & vbNewLine & _
                       "has barcode(s) already assigned to" & vbNewLine & _
                       Products(CInt(barcode)).Code & " " & _
                       Products(CInt(barcode)).Description, _
                       MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If
        ' Slots 2 to 6 repeat the same check, each with its own barcode.
        If selected_prod.Barcode2 Then
            barcode = FindBarcode(CStr(selected_prod.Barcode2))
            If barcode And selected_prod.Code <> Products(CInt(barcode)).Code Then
                MsgBox("Product " & vbNewLine & _
                       selected_prod.Code & " " & _
                       selected_prod.Description & vbNewLine & _
                       "has barcode(s) already assigned to " & vbNewLine & _
                       Products(CInt(barcode)).Code & " " & _
                       Products(CInt(barcode)).Description, _
                       MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If
        If selected_prod.Barcode3 Then
            barcode = FindBarcode(CStr(selected_prod.Barcode3))
            If barcode And selected_prod.Code <> Products(CInt(barcode)).Code Then
                MsgBox("Product " & vbNewLine & _
                       selected_prod.Code & " " & _
                       selected_prod.Description & vbNewLine & _
                       "has barcode(s) already assigned to " & vbNewLine & _
                       Products(CInt(barcode)).Code & " " & _
                       Products(CInt(barcode)).Description, _
                       MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If
        If selected_prod.Barcode4 Then
            barcode = FindBarcode(CStr(selected_prod.Barcode4))
            If barcode And selected_prod.Code <> Products(CInt(barcode)).Code Then
                MsgBox("Product " & vbNewLine & _
                       selected_prod.Code & " " & _
                       selected_prod.Description & vbNewLine & _
                       "has barcode(s) already assigned to " & vbNewLine & _
                       Products(CInt(barcode)).Code & " " & _
                       Products(CInt(barcode)).Description, _
                       MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If
        If selected_prod.Barcode5 Then
            barcode = FindBarcode(CStr(selected_prod.Barcode5))
            If barcode And selected_prod.Code <> Products(CInt(barcode)).Code Then
                MsgBox("Product " & vbNewLine & _
                       selected_prod.Code & " " & _
                       selected_prod.Description & vbNewLine & _
                       "has barcode(s) already assigned to " & vbNewLine & _
                       Products(CInt(barcode)).Code & " " & _
                       Products(CInt(barcode)).Description, _
                       MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If
        If selected_prod.Barcode6 Then
            barcode = FindBarcode(CStr(selected_prod.Barcode6))
            If barcode And selected_prod.Code <> Products(CInt(barcode)).Code Then
                MsgBox("Product " & vbNewLine & _
                       selected_prod.Code & " " & _
                       selected_prod.Description & vbNewLine & _
                       "has barcode(s) already assigned to " & vbNewLine & _
                       Products(CInt(barcode)).Code & " " & _
                       Products(CInt(barcode)).Description, _
                       MsgBoxStyle.Information, "Import Product")
                Exit Function
            End If
        End If

        ' This is reached only when all six slots passed the check.
        cont = True
        Return cont

    End Function
End Module
