''' <summary>
''' Wraps one product_data record so list controls display its code, description and size text.
''' </summary>
Public Class Product
    Friend productdata As Publics.product_data
    Public Overrides Function toString() As String
        Return Me.productdata.Code & " " & Me.productdata.Description & " " & Me.productdata.SizeDesc
    End Function
    Friend Sub New(ByVal pd As Publics.product_data)
        Me.productdata = pd
    End Sub
End Class
