''' <summary>
''' Carries one item record: a string id and name, an integer original_quantity, a Decimal price, a
''' taxable flag, a pending value kept as text, and an array of OrderInventory entries. The
''' properties only store and return values, with no range checks or defaults, so inventory stays
''' Nothing and the numbers stay zero until they are set.
''' </summary>
Public Class ItemsJSON

    Private vid As String
    Private vname As String
    Private voriginal_quantity As Integer
    ''' <summary>
    ''' pending is a String rather than a number or a flag, so any numeric or yes/no use of it needs
    ''' parsing by the caller.
    ''' </summary>
    Private vpending As String
    Private vinventory() As OrderInventory
    Private vprice As Decimal
    Private vtaxable As Boolean

    Public Property id() As String
        Get
            Return vid
        End Get
        Set(ByVal value As String)
            vid = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return vname
        End Get
        Set(ByVal value As String)
            vname = value
        End Set
    End Property

    Public Property original_quantity() As Integer
        Get
            Return voriginal_quantity
        End Get
        Set(ByVal value As Integer)
            voriginal_quantity = value
        End Set
    End Property

    Public Property pending() As String
        Get
            Return vpending
        End Get
        Set(ByVal value As String)
            vpending = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored array itself, so changes to its elements are seen through every reference
    ''' to this item.
    ''' </summary>
    Public Property inventory() As OrderInventory()
        Get
            Return vinventory
        End Get
        Set(ByVal value As OrderInventory())
            vinventory = value
        End Set
    End Property

    Public Property price() As Decimal
        Get
            Return vprice
        End Get
        Set(ByVal value As Decimal)
            vprice = value
        End Set
    End Property

    Public Property taxable() As Boolean
        Get
            Return vtaxable
        End Get
        Set(ByVal value As Boolean)
            vtaxable = value
        End Set
    End Property

End Class
