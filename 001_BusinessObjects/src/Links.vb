''' <summary>
''' Groups three arrays of SubLinks under the names Self, Collection and Customer. The brackets
''' escape the names as identifiers, so they can be used even where a name clashes with a keyword or
''' type. Each array is Nothing until it is set.
''' </summary>
Public Class Links
    Private vSelf() As SubLinks
    Private vCollection() As SubLinks
    Private vCustomer() As SubLinks

    Public Property [Self]() As SubLinks()
        Get
            Return vSelf
        End Get
        Set(ByVal value As SubLinks())
            vSelf = value
        End Set
    End Property

    Public Property [Collection]() As SubLinks()
        Get
            Return vCollection
        End Get
        Set(ByVal value As SubLinks())
            vCollection = value
        End Set
    End Property

    Public Property [Customer]() As SubLinks()
        Get
            Return vCustomer
        End Get
        Set(ByVal value As SubLinks())
            vCustomer = value
        End Set
    End Property

End Class
