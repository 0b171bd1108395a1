''' <summary>
''' Holds the shipping address of an order read from JSON; the tests read Order.Shipping.City from
''' it.
''' </summary>
Public Class OrderShipping
    Property First_name As String
    Property Last_name As String
    Property Company As String
    Property Address_1 As String
    Property Address_2 As String
    Property City As String
    Property State As String
    Property Postcode As String
    Property Country As String
End Class
