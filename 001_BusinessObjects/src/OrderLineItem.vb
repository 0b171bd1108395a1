''' <summary>
''' Holds one line item of an order read from JSON by JavaScriptSerializer; Price is a Decimal,
''' while the subtotal and total amounts stay strings.
''' </summary>
Public Class OrderLineItem
    Property Id As Integer
    Property Name As String
    Property Product_id As Integer
    Property Variation_id As Integer
    Property Quantity As Integer
    Property Tax_class As String
    Property Subtotal As String
    Property Subtotal_tax As String
    Property Total As String
    Property Total_tax As String
    Property Taxes As TaxLineItem()
    Property Meta_data As MetaData()
    Property Sku As String
    Property Price As Decimal
End Class
