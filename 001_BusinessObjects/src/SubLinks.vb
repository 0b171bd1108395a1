''' <summary>
''' Holds one link target; the tests read Order._Links.Self(0).Href from it.
''' </summary>
Public Class SubLinks
    Property Href As String
End Class
