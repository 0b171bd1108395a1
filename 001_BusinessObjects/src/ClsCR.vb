Imports DataLayer
''' <summary>
''' Reads settings from tblcr through its own DataAccess, opened on the given connection string.
''' </summary>
Public Class ClsCR
    Dim da As DataAccess
    Dim connString As String

    Public Property OnlineAddress As String

    Public Sub New(ByVal myConnString As String)
        da = New DataAccess(myConnString)
        connString = myConnString
    End Sub

    Public Function GetSingleItem() As ClsCR
        Try
            Dim clsC As New ClsCR(connString)
            ' With no rows, ExecuteScalar gives Nothing and Convert.ToString turns it into an
            ' empty string, so OnlineAddress is never Nothing.
            clsC.OnlineAddress = Convert.ToString(da.PerformCommand("SELECT OnlineAddress FROM tblcr LIMIT 1", CommandType.Text, Nothing))
            Return clsC
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
