Imports System.Web.Script.Serialization

Public Class Distance
    Property Text As String
    Property Value As Integer
End Class

Public Class Duration
    Property Text As String
    Property Value As Integer
End Class

Public Class Element
    Property Distance As Distance
    Property Duration As Duration
    Property Status As String
End Class

''' <summary>
''' Root of a nested shape: Rows holds Row objects, each Row holds Elements, and each Element pairs
''' a Distance and a Duration, each a Text and an Integer Value, with its own Status.
''' </summary>
Public Class GoogleResponse
    Property Destination_Addresses As String()
    Property Origin_Addresses As String()
    Property Rows As Row()
    Property Status As String
End Class

Public Class Row
    Property Elements As Element()
End Class
