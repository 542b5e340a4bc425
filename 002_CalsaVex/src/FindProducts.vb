''' <summary>
''' Finds a product by code or bin number in the shared 1-based Products array, and picks the first
''' placeholder code that no product uses.
''' </summary>
Module FindProducts
    Public Function FindProduct(ByVal fprodcode As String) As Integer
        Dim count As Integer
        Dim foundprod As Integer

On Error GoTo err_handler
        If Not fprodcode = "" Then
            foundprod = 0
            For count = 1 To num_products
                If Products(count).Code = fprodcode Then
                    foundprod = count
                    count = num_products
                End If
            Next
            ' Bin numbers are searched only when no product has the code, so a code match wins
            ' even when it sits on a later product. The result is 0 when nothing matches or the
            ' code is empty.
            If foundprod = 0 Then
                For count = 1 To num_products
                    If Products(count).BinNumber = fprodcode Then
                        foundprod = count
                        count = num_products
                    End If
                Next
            End If

            FindProduct = foundprod
        End If
exit_handler:
        Exit Function
err_handler:
        MsgBox(Err.Description)
        Resume exit_handler
        Resume Next
    End Function

    Public Function get_new_code() As String
        Dim maincount As Integer
        On Error GoTo err_handler
        For maincount = 1 To 999
            ' Tries ZZ001 to ZZ999, with D3 padding 7 to 007, and returns the first that
            ' FindProduct matches neither as code nor as bin number. When all are taken, or on
            ' error, the result is an empty string.
            If FindProduct("ZZ" & maincount.ToString("D3")) = 0 Then
                get_new_code = "ZZ" & maincount.ToString("D3")
                Exit Function
            End If
        Next maincount
exit_handler:
        get_new_code = ""
        Exit Function
err_handler:
        MsgBox(Err.Description)
        Resume exit_handler
        Resume Next
    End Function

End Module
