Module CountOrderFile

    ''' <summary>
    ''' Loads the current location's previous count order from the outlet's hh_count_order(bar).txt,
    ''' which FTP_Link sends with the products file. Each line is "CODE",location,order,items,units;
    ''' only lines of the current location (Location_ID) are kept, in Count_Order(1 to
    ''' num_location_counts), with the product's description, bin, size and index taken from the
    ''' products array. Returns False if the file can't be read.
    ''' </summary>
    Public Function read_Count_Order_File() As Boolean
        Dim Count_Order_Stream As System.IO.StreamReader
        Dim order_line As String
        Dim code As String
        Dim location As Integer
        Dim p_index As Integer

        On Error GoTo ErrorTrap

        num_location_counts = 0
        Count_Order_Stream = System.IO.File.OpenText(home_path & outlet_dir & "\hh_count_order" & Bar_ID & ".txt")
        While Count_Order_Stream.Peek() >= 0
            order_line = Count_Order_Stream.ReadLine()
            startpos = 1
            code = get_parameter(order_line, True, False)
            location = CInt(Val(get_parameter(order_line, False, False)))
            p_index = FindProducts.FindProduct(code)
            ' A product that is not in the products file is left out.
            If location = Location_ID And p_index <> 0 And num_location_counts < 20000 Then
                num_location_counts = num_location_counts + 1
                With Count_Order(num_location_counts)
                    .Code = Products(p_index).Code
                    .Description = Products(p_index).Description
                    .BinNumber = Products(p_index).BinNumber
                    .SizeDesc = Products(p_index).SizeDesc
                    .Loc_num = location
                    .P_Index = p_index
                    .Item = CInt(Val(get_parameter(order_line, False, False)))
                    .Items = CInt(Val(get_parameter(order_line, False, False)))
                    .Units = CInt(Val(get_parameter(order_line, False, True)))
                End With
            End If
        End While
        Count_Order_Stream.Close()
        read_Count_Order_File = True

Finish:
        Exit Function
ErrorTrap:
        MsgBox(Err.Description)
        read_Count_Order_File = False
        Resume Finish
    End Function
End Module
