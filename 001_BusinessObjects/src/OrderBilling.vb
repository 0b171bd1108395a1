''' <summary>
''' Holds one billing contact: name, company, two address lines, city, state, postcode, country,
''' email, phone and a Txtmsg value, all as strings. The properties store and return values without
''' trimming, format checks or defaults, so an unset member reads as Nothing rather than as an empty
''' string.
''' </summary>
Public Class OrderBilling

    Private vFirst_name As String
    Private vLast_name As String
    Private vCompany As String
    Private vAddress_1 As String
    Private vAddress_2 As String
    Private vCity As String
    Private vState As String
    Private vPostcode As String
    Private vCountry As String
    Private vEmail As String
    Private vPhone As String
    ''' <summary>
    ''' vTxtMsg is exposed as Txtmsg, with a lower-case m, so name-based mapping sees that spelling.
    ''' </summary>
    Private vTxtMsg As String

    Public Property First_name() As String
        Get
            Return vFirst_name
        End Get
        Set(ByVal value As String)
            vFirst_name = value
        End Set
    End Property

    Public Property Last_name() As String
        Get
            Return vLast_name
        End Get
        Set(ByVal value As String)
            vLast_name = value
        End Set
    End Property

    Public Property Company() As String
        Get
            Return vCompany
        End Get
        Set(ByVal value As String)
            vCompany = value
        End Set
    End Property

    Public Property Address_1() As String
        Get
            Return vAddress_1
        End Get
        Set(ByVal value As String)
            vAddress_1 = value
        End Set
    End Property

    Public Property Address_2() As String
        Get
            Return vAddress_2
        End Get
        Set(ByVal value As String)
            vAddress_2 = value
        End Set
    End Property

    Public Property City() As String
        Get
            Return vCity
        End Get
        Set(ByVal value As String)
            vCity = value
        End Set
    End Property

    Public Property State() As String
        Get
            Return vState
        End Get
        Set(ByVal value As String)
            vState = value
        End Set
    End Property

    ''' <summary>
    ''' Postcode is a String, so leading zeros and letters are kept exactly as given; converting it
    ''' to a number would lose them.
    ''' </summary>
    Public Property Postcode() As String
        Get
            Return vPostcode
        End Get
        Set(ByVal value As String)
            vPostcode = value
        End Set
    End Property

    Public Property Country() As String
        Get
            Return vCountry
        End Get
        Set(ByVal value As String)
            vCountry = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return vEmail
        End Get
        Set(ByVal value As String)
            vEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Phone is free text with no format rule, so spaces, dashes or a leading plus sign pass
    ''' through unchanged.
    ''' </summary>
    Public Property Phone() As String
        Get
            Return vPhone
        End Get
        Set(ByVal value As String)
            vPhone = value
        End Set
    End Property

    Public Property Txtmsg() As String
        Get
            Return vTxtMsg
        End Get
        Set(ByVal value As String)
            vTxtMsg = value
        End Set
    End Property

    ''' <summary>
    ''' The public parameterless constructor lets serializers build the object before filling it;
    ''' every property is Nothing until it is set.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
