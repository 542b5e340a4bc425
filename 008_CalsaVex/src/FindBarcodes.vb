''' <summary>
''' Returns the 1-based index of the first entry in Products(1..num_products) where any of the six
''' barcode fields equals the given text, or 0 when there is no match, the text is empty or an error
''' occurs.
''' </summary>
Module FindBarcodes

        Function FindBarcode(ByVal fbarcode As String) As Integer
            Dim i, thiscode As Integer
            Dim last As Integer

            On Error GoTo errhead
            If fbarcode <> "" Then
                thiscode = 0
                last = num_products

                For i = 1 To last
                    With Products(i)
                        If .Barcode1 = fbarcode Or .Barcode2 = fbarcode Or .Barcode3 = fbarcode Or .Barcode4 = fbarcode Or .Barcode5 = fbarcode Or .Barcode6 = fbarcode Then
                            thiscode = i
                            ' Moving the counter to the end makes Next stop the loop after this
                            ' item, so the first match wins.
                            i = num_products
                        End If
                    End With
                Next

                FindBarcode = thiscode
            End If

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : FindBarcode = 0 : Resume errtail : Resume Next
        End Function

End Module
