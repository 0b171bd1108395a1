Imports DataLayer

Public Class ClsSC

    Private Shared da As DataAccess

    Public Shared Sub InitializeConnection(ByVal myConnString As String)
        da = New DataAccess(myConnString)
    End Sub

    Public Shared Function RetrieveConnection() As DataAccess
        Return da
    End Function

End Class
