''' <summary>
''' Looks up a product by barcode in the shared 1-based Products array and returns its index, or 0
''' when none matches.
''' </summary>
Module FindBarcodes
    Public Function FindBarcode(ByVal fbarcode As String) As Integer
        Dim count As Integer
        Dim foundprod As Integer
        On Error GoTo err_handler
        If Not fbarcode = "" Then
            foundprod = 0
            For count = 1 To num_products
                ' Any of the six barcode fields may match. Setting count to num_products ends the
                ' loop after this pass, so the first match wins. An empty barcode returns 0
                ' without a scan.
                If Products(count).Barcode1 = fbarcode Or Products(count).Barcode2 = fbarcode Or _
                    Products(count).Barcode3 = fbarcode Or Products(count).Barcode4 = fbarcode Or _
                    Products(count).Barcode5 = fbarcode Or Products(count).Barcode6 = fbarcode Then
                    foundprod = count
                    count = num_products
                End If
            Next

            FindBarcode = foundprod
        End If
exit_handler:
        Exit Function
err_handler:
        MsgBox(Err.Description)
        Resume exit_handler
        Resume Next
    End Function
End Module
