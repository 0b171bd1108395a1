''' <summary>
''' Holds one coupon applied to an order: an integer ID, a text Code, Decimal Discount and
''' Discount_Tax amounts, and an array of MetaData entries. The properties store and return values
''' without any checks. Meta_data stays Nothing until it is assigned, and its getter hands back the
''' same array, so changes to its elements are seen by every holder.
''' </summary>
Public Class CouponItem
    Private vID As Integer
    Private vCode As String
    ''' <summary>
    ''' Decimal keeps cent amounts exact, unlike the Double amounts used in FeeLineItem.
    ''' </summary>
    Private vDiscount As Decimal
    Private vDiscount_Tax As Decimal
    Private vMeta_Data() As MetaData

    Public Property ID() As Integer
        Get
            Return vID
        End Get
        Set(ByVal value As Integer)
            vID = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return vCode
        End Get
        Set(ByVal value As String)
            vCode = value
        End Set
    End Property

    Public Property Discount() As Decimal
        Get
            Return vDiscount
        End Get
        Set(ByVal value As Decimal)
            vDiscount = value
        End Set
    End Property

    Public Property Discount_Tax() As Decimal
        Get
            Return vDiscount_Tax
        End Get
        Set(ByVal value As Decimal)
            vDiscount_Tax = value
        End Set
    End Property

    Public Property Meta_data() As MetaData()
        Get
            Return vMeta_Data
        End Get
        Set(ByVal value As MetaData())
            vMeta_Data = value
        End Set
    End Property

End Class
