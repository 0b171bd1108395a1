''' <summary>
''' Holds one shipping line of a deserialized order, with its method, string amounts and taxes.
''' </summary>
Public Class ShippingLine
    Property Id As Integer
    Property Method_title As String
    Property Method_id As String
    Property Total As String
    Property Total_tax As String
    Property Taxes As TaxLineItem()
    Property Meta_data As MetaData()
End Class
