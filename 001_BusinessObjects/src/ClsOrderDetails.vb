''' <summary>
''' Holds one row for tblorderdetails until ClsOrders.InsertOnline writes it. The first five columns
''' (OrderNumber, the three prices and Tax1Charge) sit in settable properties; the other 54 are
''' fixed in the values array when the object is built. GetValues joins the two in the order of the
''' shared columns array, which is then paired name by name with MySQL parameters.
''' </summary>
Public Class ClsOrderDetails
    Dim connString As String
    Dim values() As Object
    ''' <summary>
    ''' This order is the contract for GetValues: value i binds to column i. If a column is added
    ''' without a matching value, Parameters throws IndexOutOfRangeException. If a value is added
    ''' without a column, it is silently dropped.
    ''' </summary>
    Friend Shared ReadOnly columns() As String = {"OrderNumber", "Price", "ListPrice", "OrigPrice", "Tax1Charge",
        "SeatNo", "Quantity", "OrigQuantity", "ItemID", "Description", "Size", "CategoryID", "Voided", "Tax2Charge", "Discount",
        "Discounted", "Cost", "Surcharge", "KitchenNo", "Printed", "Sent", "CourseNo", "Comped", "Sequence", "Tax1Applies",
        "EmployeeID", "SplitNo", "Notes", "Tax2Applies", "GroupNo", "PrinterNo", "Instructions", "DiscountPercent", "Points",
        "Weight", "Weighed", "Unit", "Returned", "UnitQuantity", "PriceLevel", "Barcode", "Department", "Category",
        "KitchenQuantity", "Multiplier", "Tax1Rate", "Tax2Rate", "Tax3Rate", "LineNo", "ParentLineNo", "ReasonID", "DateCreated",
        "DateModified", "ModifiedBy", "OrigOrderNumber", "SerialNo", "Reference", "Refunded", "Memo"}

    ''' <summary>
    ''' InsertOnline overwrites this with the parent order's number just before writing, so the
    ''' number given to the constructor only holds if nothing renumbers it.
    ''' </summary>
    Public Property OrderNumber As Integer
    ''' <summary>
    ''' Because these are properties and not part of values, they can be read or changed after
    ''' construction, and GetValues takes their current values.
    ''' </summary>
    Public Property odPrice As Decimal
    Public Property odListPrice As Decimal
    Public Property odOrigPrice As Decimal
    Public Property odTax1Charge As Decimal

    ''' <summary>
    ''' The parameter order is not the column order (seatNo comes before orderNumber, and price is
    ''' eleventh), so the values array below rearranges the arguments to follow columns from SeatNo
    ''' onward.
    ''' </summary>
    Public Sub New(ByVal myConnString As String, ByVal seatNo As Integer, ByVal orderNumber As Integer, ByVal quantity As Decimal,
                   ByVal origQuantity As Decimal, ByVal itemID As String, ByVal description As String, ByVal size As String,
                   ByVal categoryID As Integer, ByVal voided As Boolean, ByVal price As Decimal, ByVal tax1Charge As Decimal,
                   ByVal tax2Charge As Decimal, ByVal discount As Decimal, ByVal discounted As Boolean, ByVal cost As Decimal,
                   ByVal surcharge As Decimal, ByVal kitchenNo As Integer, ByVal printed As Boolean, ByVal sent As Boolean,
                   ByVal courseNo As Integer, ByVal comped As Boolean, ByVal sequence As Integer, ByVal tax1Applies As Boolean,
                   ByVal employeeID As Integer, ByVal splitNo As Integer, ByVal notes As String, ByVal tax2Applies As Boolean,
                   ByVal groupNo As Integer, ByVal printerNo As Integer, ByVal instructions As String,
                   ByVal discountPercent As Decimal, ByVal origPrice As Decimal, ByVal points As Integer,
                   ByVal weight As Decimal, ByVal weighed As Boolean, ByVal unit As String, ByVal returned As Boolean,
                   ByVal unitQuantity As Decimal, ByVal priceLevel As Integer, ByVal barcode As String,
                   ByVal listPrice As Decimal, ByVal department As String, ByVal category As String,
                   ByVal kitchenQuantity As Decimal, ByVal multiplier As Decimal, ByVal tax1Rate As Decimal,
                   ByVal tax2Rate As Decimal, ByVal tax3Rate As Decimal, ByVal lineNo As Integer, ByVal parentLineNo As Integer,
                   ByVal reasonID As Integer, ByVal dateCreated As Date, ByVal dateModified As Date, ByVal modifiedBy As String,
                   ByVal origOrderNumber As Integer, ByVal serialNo As String, ByVal reference As String,
                   ByVal refunded As Boolean, ByVal memo As String)
        connString = myConnString
        Me.OrderNumber = orderNumber
        odPrice = price
        odListPrice = listPrice
        odOrigPrice = origPrice
        odTax1Charge = tax1Charge
        ' values(k) binds to columns(k + 5). For example, values(0) = seatNo goes to SeatNo and
        ' values(53) = memo goes to Memo, giving 54 values after the five property columns.
        values = New Object() {seatNo, quantity, origQuantity, itemID, description, size, categoryID, voided, tax2Charge, discount, discounted,
            cost, surcharge, kitchenNo, printed, sent, courseNo, comped, sequence, tax1Applies, employeeID, splitNo, notes,
            tax2Applies, groupNo, printerNo, instructions, discountPercent, points, weight, weighed, unit, returned,
            unitQuantity, priceLevel, barcode, department, category, kitchenQuantity, multiplier, tax1Rate, tax2Rate, tax3Rate,
            lineNo, parentLineNo, reasonID, dateCreated, dateModified, modifiedBy, origOrderNumber, serialNo, reference,
            refunded, memo}
    End Sub

    Friend Function GetValues() As Object()
        ' The properties are read at call time, so a renumbered OrderNumber is what gets bound.
        ' LINQ Concat builds a new 59-item array with the five property values first.
        Return New Object() {OrderNumber, odPrice, odListPrice, odOrigPrice, odTax1Charge}.Concat(values).ToArray
    End Function

End Class
