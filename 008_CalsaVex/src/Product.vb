''' <summary>
''' Wraps a product_data record, displaying its code, description and size text joined by spaces.
''' </summary>
Public Class Product

    Friend productdata As product_data

    Public Overrides Function ToString() As String
        Return productdata.Code & " " & productdata.Description & " " & productdata.SizeDesc
    End Function

    Friend Sub New(ByVal pd As product_data)
        productdata = pd
    End Sub

End Class
