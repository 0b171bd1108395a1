''' <summary>
''' Holds one note of an order read from JSON; Date_created stays a string.
''' </summary>
Public Class OrderNote
    Property Id As Integer
    Property Author As String
    Property Date_created As String
    Property Note As String
    Property Customer_note As Boolean
End Class
