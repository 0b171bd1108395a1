''' <summary>
''' Holds one tax entry of a deserialized order, used for each line item's Taxes, with its amounts
''' kept as strings.
''' </summary>
Public Class TaxLineItem
    Property Id As Integer
    Property Rate_code As String
    Property Rate_id As Integer
    Property Label As String
    Property Compound As Boolean
    Property Tax_total As String
    Property Shipping_tax_total As String
    Property Meta_data As MetaData()
    Property Total As String
    Property Subtotal As String
End Class
