' Clears all four barcodes of the selected product after a Yes/No confirmation, then records the
' change through write_Changes_File_BC.
Imports System.Data.OleDb

Module Changes

    Public Function Zero_Barcodes() As Integer
        Dim response As Integer
        ' A prod_index of 0 means no product has been chosen, so the user is told and nothing
        ' changes.
        If prod_index <> 0 Then
            response = MsgBox("Zero the barcodes?" & vbLf & Products(prod_index).Description, MsgBoxStyle.YesNo, "CalsaVex Food")
            If response = MsgBoxResult.Yes Then
                Products(prod_index).Barcode1 = 0
                Products(prod_index).Barcode2 = 0
                Products(prod_index).Barcode3 = 0
                Products(prod_index).Barcode4 = 0
                Call write_Changes_File_BC(prod_index)
            End If
        Else
            MsgBox("You haven't entered a product code yet.")
        End If
    End Function

End Module
