''' <summary>
''' One key/value entry with an integer ID. Value is typed Object, so it can hold a string, a number
''' or a nested structure, and callers have to check its runtime type before casting it.
''' </summary>
Public Class MetaData
    Private vID As Integer
    Private vKey As String
    Private vValue As Object

    Public Property ID() As Integer
        Get
            Return vID
        End Get
        Set(ByVal value As Integer)
            vID = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return vKey
        End Get
        Set(ByVal value As String)
            vKey = value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return vValue
        End Get
        Set(ByVal value As Object)
            vValue = value
        End Set
    End Property


End Class
