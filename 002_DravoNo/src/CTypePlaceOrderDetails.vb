Public Class CTypePlaceOrderDetails
End Class
