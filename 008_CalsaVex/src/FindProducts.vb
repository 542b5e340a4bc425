''' <summary>
''' Finds a product's 1-based index by an exact Code match in a linear scan, returning 0 when none
''' matches, and builds fresh codes by trying ZZ001 to ZZ999 in order until FindProduct finds no
''' match.
''' </summary>
Module FindProducts

    Function FindProduct(ByVal fprodcode As String) As Integer
        Dim i, thiscode As Integer
        Dim last As Integer

        On Error GoTo errhead
        If fprodcode <> "" Then

            thiscode = 0
            last = num_products

            For i = 1 To last
                If Products(i).Code = fprodcode Then
                    thiscode = i
                    i = num_products
                End If
            Next

            FindProduct = thiscode
        End If

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : FindProduct = 0 : Resume errtail : Resume Next
    End Function

    Function get_new_code() As String

        Dim thiscode As String
        Dim codenumber As Integer

        On Error GoTo errhead

        For codenumber = 1 To 999
            ' D3 pads the number to three digits, so 7 gives ZZ007; if all 999 codes are taken,
            ' the function returns an empty string.
            thiscode = "ZZ" & codenumber.ToString("D3")
            If FindProduct(thiscode) = 0 Then
                get_new_code = thiscode
                Exit Function
            End If
        Next

        get_new_code = ""

errtail:    Exit Function
errhead:     MsgBox(Err.Description) : get_new_code = "" : Resume errtail : Resume Next
    End Function

End Module
