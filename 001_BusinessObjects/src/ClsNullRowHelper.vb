''' <summary>
''' Reads one column of a DataRow as a Decimal, Boolean or Integer, returning 0 or False when the
''' column holds a database null, where CDec, CBool or CInt would otherwise throw.
''' </summary>
Public Class ClsNullRowHelper

    Public Function Dec(ByVal dr As DataRow, ByVal column As String) As Decimal
        If IsDBNull(dr(column)) Then Return 0
        Return CDec(dr(column))
    End Function

    Public Function Bool(ByVal dr As DataRow, ByVal column As String) As Boolean
        If IsDBNull(dr(column)) Then Return False
        Return CBool(dr(column))
    End Function

    Public Function Int(ByVal dr As DataRow, ByVal column As String) As Integer
        If IsDBNull(dr(column)) Then Return 0
        Return CInt(dr(column))
    End Function

End Class
