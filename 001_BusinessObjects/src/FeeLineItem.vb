''' <summary>
''' Holds one fee entry on an order: an id, a name, tax class and tax status as text, three money
''' values as Double, a per-tax breakdown array and a metadata array. The properties only store and
''' return values. Nothing ties Total or Total_Tax to Amount or to the Taxes entries, so any totals
''' are kept consistent by whoever fills the object. The arrays stay Nothing until they are set.
''' </summary>
Public Class FeeLineItem
    Private vId As Integer
    Private vName As String
    Private vTax_class As String
    Private vTax_status As String
    ''' <summary>
    ''' Amounts are Double, while CouponItem uses Decimal, so moving values between them can round:
    ''' 0.1 has no exact Double form, and adding 0.1 three times gives 0.30000000000000004.
    ''' </summary>
    Private vAmount As Double
    Private vTotal As Double
    Private vTotal_Tax As Double

    ''' <summary>
    ''' Arrays are reference types, so the getters below return the stored array itself, and element
    ''' edits made through them change this object too.
    ''' </summary>
    Private vTaxes() As TaxLineItem
    Private vMeta_Data() As MetaData


    Public Property Id() As Integer
        Get
            Return vId
        End Get
        Set(ByVal value As Integer)
            vId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return vName
        End Get
        Set(ByVal value As String)
            vName = value
        End Set
    End Property

    Public Property Tax_Class() As String
        Get
            Return vTax_class
        End Get
        Set(ByVal value As String)
            vTax_class = value
        End Set
    End Property

    Public Property Tax_Status() As String
        Get
            Return vTax_status
        End Get
        Set(ByVal value As String)
            vTax_status = value
        End Set
    End Property

    Public Property Amount() As Double
        Get
            Return vAmount
        End Get
        Set(ByVal value As Double)
            vAmount = value
        End Set
    End Property

    Public Property Total() As Double
        Get
            Return vTotal
        End Get
        Set(ByVal value As Double)
            vTotal = value
        End Set
    End Property

    Public Property Total_Tax() As Double
        Get
            Return vTotal_Tax
        End Get
        Set(ByVal value As Double)
            vTotal_Tax = value
        End Set
    End Property

    Public Property Taxes() As TaxLineItem()
        Get
            Return vTaxes
        End Get
        Set(ByVal value As TaxLineItem())
            vTaxes = value
        End Set
    End Property

    Public Property Meta_Data() As MetaData()
        Get
            Return vMeta_Data
        End Get
        Set(ByVal value As MetaData())
            vMeta_Data = value
        End Set
    End Property

End Class
