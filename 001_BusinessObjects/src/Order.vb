''' <summary>
''' Models one order as a flat set of properties plus nested objects: Billing and Shipping
''' addresses, arrays of line, tax, shipping, fee and coupon entries, metadata, Links and an
''' OrderNote. Each property is a plain field and accessor pair with no validation, so a serializer
''' or hand-written code can fill the properties in any order. Id and Parent_id are the only numeric
''' members; every amount, date and flag is held as text. The arrays and nested objects stay Nothing
''' until they are assigned, so readers must check for Nothing before looping over them or
''' dereferencing them.
''' </summary>
Public Class Order
    Private vId As Integer
    ''' <summary>
    ''' Parent_id is an Integer, so an order with no parent reads as 0 rather than Nothing.
    ''' </summary>
    Private vParent_id As Integer
    ''' <summary>
    ''' Number is text and separate from the integer Id, so the two values can differ and neither is
    ''' derived from the other here.
    ''' </summary>
    Private vNumber As String
    Private vOrder_key As String
    Private vCreated_via As String
    Private vVersion As String
    Private vStatus As String
    Private vCurrency As String
    ''' <summary>
    ''' The date fields are plain strings with no parsing, so comparing or sorting them works on the
    ''' characters and not on time values.
    ''' </summary>
    Private vDate_created As String
    Private vDate_created_gmt As String
    Private vDate_modified As String
    Private vDate_modified_gmt As String
    ''' <summary>
    ''' The money totals are strings, so an ordinal comparison puts "10.00" before "9.00";
    ''' arithmetic or ordering needs an explicit conversion, for example Decimal.Parse with a fixed
    ''' culture, so that the decimal separator is read the same way everywhere.
    ''' </summary>
    Private vDiscount_total As String
    Private vDiscount_tax As String
    Private vShipping_total As String
    Private vShipping_tax As String
    Private vCart_tax As String
    Private vTotal As String
    Private vTotal_tax As String
    ''' <summary>
    ''' Kept as text rather than as a Boolean, so any test of this value is a string test and
    ''' depends on the exact spelling stored.
    ''' </summary>
    Private vPrices_include_tax As String
    ''' <summary>
    ''' Customer_id is a String even though Id is an Integer, so matching an order to a customer
    ''' compares text.
    ''' </summary>
    Private vCustomer_id As String
    Private vCustomer_ip_address As String
    Private vCustomer_user_agent As String
    Private vCustomer_note As String
    ''' <summary>
    ''' Billing and Shipping use separate types, so the two addresses can carry different fields;
    ''' OrderBilling, for example, has Email, Phone and Txtmsg.
    ''' </summary>
    Private vBilling As OrderBilling
    Private vShipping As OrderShipping
    Private vPayment_method As String
    Private vPayment_method_title As String
    Private vTransaction_id As String
    Private vDate_paid As String
    Private vDate_paid_gmt As String
    Private vDate_completed As String
    Private vDate_completed_gmt As String
    Private vCart_hash As String
    ''' <summary>
    ''' These arrays start as Nothing, not as empty arrays; a For Each over one of them before it is
    ''' assigned throws.
    ''' </summary>
    Private vMeta_data() As MetaData
    Private vLine_items() As OrderLineItem
    ''' <summary>
    ''' Tax_lines uses the same TaxLineItem type as FeeLineItem.Taxes, so order-level and fee-level
    ''' tax entries share one shape.
    ''' </summary>
    Private vTax_lines() As TaxLineItem
    Private vShipping_lines() As ShippingLine
    Private vFee_lines() As FeeLineItem
    ''' <summary>
    ''' CouponItem holds its amounts as Decimal while this class holds its totals as strings, so
    ''' combining them needs a conversion.
    ''' </summary>
    Private vCoupon_lines() As CouponItem
    ''' <summary>
    ''' Refunds are plain strings with no structure, so any amount or id inside an entry has to be
    ''' parsed out by the reader.
    ''' </summary>
    Private vRefunds() As String
    ''' <summary>
    ''' Currency_symbol is stored apart from Currency, and nothing here keeps the two consistent.
    ''' </summary>
    Private vCurrency_symbol As String
    Private vLinks As Links
    ''' <summary>
    ''' Holds a single OrderNote, not an array, so assigning a new note replaces the previous one.
    ''' </summary>
    Private vOrderNote As OrderNote

    Public Property Id() As Integer
        Get
            Return vId
        End Get
        Set(ByVal value As Integer)
            vId = value
        End Set
    End Property

    Public Property Parent_id() As Integer
        Get
            Return vParent_id
        End Get
        Set(ByVal value As Integer)
            vParent_id = value
        End Set
    End Property

    Public Property Number() As String
        Get
            Return vNumber
        End Get
        Set(ByVal value As String)
            vNumber = value
        End Set
    End Property

    Public Property Order_key() As String
        Get
            Return vOrder_key
        End Get
        Set(ByVal value As String)
            vOrder_key = value
        End Set
    End Property

    Public Property Created_via() As String
        Get
            Return vCreated_via
        End Get
        Set(ByVal value As String)
            vCreated_via = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return vVersion
        End Get
        Set(ByVal value As String)
            vVersion = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return vStatus
        End Get
        Set(ByVal value As String)
            vStatus = value
        End Set
    End Property

    Public Property Currency() As String
        Get
            Return vCurrency
        End Get
        Set(ByVal value As String)
            vCurrency = value
        End Set
    End Property

    ''' <summary>
    ''' Date_created and Date_created_gmt are set independently; nothing here converts one into the
    ''' other or checks that they agree.
    ''' </summary>
    Public Property Date_created() As String
        Get
            Return vDate_created
        End Get
        Set(ByVal value As String)
            vDate_created = value
        End Set
    End Property

    Public Property Date_created_gmt() As String
        Get
            Return vDate_created_gmt
        End Get
        Set(ByVal value As String)
            vDate_created_gmt = value
        End Set
    End Property

    Public Property Date_modified() As String
        Get
            Return vDate_modified
        End Get
        Set(ByVal value As String)
            vDate_modified = value
        End Set
    End Property

    Public Property Date_modified_gmt() As String
        Get
            Return vDate_modified_gmt
        End Get
        Set(ByVal value As String)
            vDate_modified_gmt = value
        End Set
    End Property

    Public Property Discount_total() As String
        Get
            Return vDiscount_total
        End Get
        Set(ByVal value As String)
            vDiscount_total = value
        End Set
    End Property

    Public Property Discount_tax() As String
        Get
            Return vDiscount_tax
        End Get
        Set(ByVal value As String)
            vDiscount_tax = value
        End Set
    End Property

    Public Property Shipping_total() As String
        Get
            Return vShipping_total
        End Get
        Set(ByVal value As String)
            vShipping_total = value
        End Set
    End Property

    Public Property Shipping_tax() As String
        Get
            Return vShipping_tax
        End Get
        Set(ByVal value As String)
            vShipping_tax = value
        End Set
    End Property

    Public Property Cart_tax() As String
        Get
            Return vCart_tax
        End Get
        Set(ByVal value As String)
            vCart_tax = value
        End Set
    End Property

    ''' <summary>
    ''' Total is independent of the line, tax, shipping, fee and coupon arrays; nothing here
    ''' recomputes it when those arrays change.
    ''' </summary>
    Public Property Total() As String
        Get
            Return vTotal
        End Get
        Set(ByVal value As String)
            vTotal = value
        End Set
    End Property

    Public Property Total_tax() As String
        Get
            Return vTotal_tax
        End Get
        Set(ByVal value As String)
            vTotal_tax = value
        End Set
    End Property

    Public Property Prices_include_tax() As String
        Get
            Return vPrices_include_tax
        End Get
        Set(ByVal value As String)
            vPrices_include_tax = value
        End Set
    End Property

    Public Property Customer_id() As String
        Get
            Return vCustomer_id
        End Get
        Set(ByVal value As String)
            vCustomer_id = value
        End Set
    End Property

    Public Property Customer_ip_address() As String
        Get
            Return vCustomer_ip_address
        End Get
        Set(ByVal value As String)
            vCustomer_ip_address = value
        End Set
    End Property

    Public Property Customer_user_agent() As String
        Get
            Return vCustomer_user_agent
        End Get
        Set(ByVal value As String)
            vCustomer_user_agent = value
        End Set
    End Property

    Public Property Customer_note() As String
        Get
            Return vCustomer_note
        End Get
        Set(ByVal value As String)
            vCustomer_note = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored OrderBilling instance itself, so setting its properties through this
    ''' getter changes this order's billing data.
    ''' </summary>
    Public Property Billing() As OrderBilling
        Get
            Return vBilling
        End Get
        Set(ByVal value As OrderBilling)
            vBilling = value
        End Set
    End Property

    Public Property Shipping() As OrderShipping
        Get
            Return vShipping
        End Get
        Set(ByVal value As OrderShipping)
            vShipping = value
        End Set
    End Property

    Public Property Payment_method() As String
        Get
            Return vPayment_method
        End Get
        Set(ByVal value As String)
            vPayment_method = value
        End Set
    End Property

    Public Property Payment_method_title() As String
        Get
            Return vPayment_method_title
        End Get
        Set(ByVal value As String)
            vPayment_method_title = value
        End Set
    End Property

    Public Property Transaction_id() As String
        Get
            Return vTransaction_id
        End Get
        Set(ByVal value As String)
            vTransaction_id = value
        End Set
    End Property

    Public Property Date_paid() As String
        Get
            Return vDate_paid
        End Get
        Set(ByVal value As String)
            vDate_paid = value
        End Set
    End Property

    Public Property Date_paid_gmt() As String
        Get
            Return vDate_paid_gmt
        End Get
        Set(ByVal value As String)
            vDate_paid_gmt = value
        End Set
    End Property

    Public Property Date_completed() As String
        Get
            Return vDate_completed
        End Get
        Set(ByVal value As String)
            vDate_completed = value
        End Set
    End Property

    Public Property Date_completed_gmt() As String
        Get
            Return vDate_completed_gmt
        End Get
        Set(ByVal value As String)
            vDate_completed_gmt = value
        End Set
    End Property

    Public Property Cart_hash() As String
        Get
            Return vCart_hash
        End Get
        Set(ByVal value As String)
            vCart_hash = value
        End Set
    End Property

    Public Property Meta_data() As MetaData()
        Get
            Return vMeta_data
        End Get
        Set(ByVal value As MetaData())
            vMeta_data = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored array, so replacing an element through it changes this order;
    ''' assigning a new array replaces the whole list.
    ''' </summary>
    Public Property Line_items() As OrderLineItem()
        Get
            Return vLine_items
        End Get
        Set(ByVal value As OrderLineItem())
            vLine_items = value
        End Set
    End Property

    Public Property Tax_lines() As TaxLineItem()
        Get
            Return vTax_lines
        End Get
        Set(ByVal value As TaxLineItem())
            vTax_lines = value
        End Set
    End Property

    Public Property Shipping_lines() As ShippingLine()
        Get
            Return vShipping_lines
        End Get
        Set(ByVal value As ShippingLine())
            vShipping_lines = value
        End Set
    End Property

    Public Property Fee_lines() As FeeLineItem()
        Get
            Return vFee_lines
        End Get
        Set(ByVal value As FeeLineItem())
            vFee_lines = value
        End Set
    End Property

    Public Property Coupon_lines() As CouponItem()
        Get
            Return vCoupon_lines
        End Get
        Set(ByVal value As CouponItem())
            vCoupon_lines = value
        End Set
    End Property

    Public Property Refunds() As String()
        Get
            Return vRefunds
        End Get
        Set(ByVal value As String())
            vRefunds = value
        End Set
    End Property

    ''' <summary>
    ''' The property is spelled Currency_Symbol with a capital S while the field is
    ''' vCurrency_symbol; name-based mapping sees the property spelling.
    ''' </summary>
    Public Property Currency_Symbol() As String
        Get
            Return vCurrency_symbol
        End Get
        Set(ByVal value As String)
            vCurrency_symbol = value
        End Set
    End Property

    ''' <summary>
    ''' The leading underscore is part of the property name, so name-based mapping looks for
    ''' "_Links" and not "Links".
    ''' </summary>
    Public Property _Links() As Links
        Get
            Return vLinks
        End Get
        Set(ByVal value As Links)
            vLinks = value
        End Set
    End Property

    Public Property OrderNote() As OrderNote
        Get
            Return vOrderNote
        End Get
        Set(ByVal value As OrderNote)
            vOrderNote = value
        End Set
    End Property


    ''' <summary>
    ''' The public parameterless constructor lets a serializer create an empty Order and then set
    ''' its properties one by one; every member starts at its default.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
