Imports DataLayer
Imports MySql.Data.MySqlClient
''' <summary>
''' Builds rows for tblorders and writes an online order together with its detail rows. It also
''' checks whether an online id is already stored. InsertText and Parameters are shared with
''' ClsEvent.
''' </summary>
Public Class ClsOrders
    Dim da As DataAccess
    Dim connString As String
    ''' <summary>
    ''' Holds the order columns from Source onward. Only the long constructor fills it, so
    ''' InsertOnline needs its order argument built that way for the Concat to work.
    ''' </summary>
    Dim values() As Object
    ''' <summary>
    ''' The first eight names are bound from properties and the computerName argument in
    ''' InsertOnline; the remaining 56, Source through OnlineDate, line up with values by position.
    ''' </summary>
    Private Shared ReadOnly columns() As String = {"OrderNumber", "OnlineID", "ProjectTitle", "Tax1", "Tax2", "AllowText", "Tip", "ComputerName",
        "Source", "ReadyTime", "CustomerID", "Company", "FirstName", "LastName", "Address1", "Address2", "City", "State",
        "Country", "Zip", "Phone", "PhoneExt", "TableNo", "Guests", "TakenBy", "ServerName", "Charges", "Paid", "Discount",
        "Deposit", "Status", "Voided", "Tendered", "ChangeDue", "StationNo", "Notes", "ShipCompany", "ShipFirstName",
        "ShipLastName", "ShipAddress1", "ShipAddress2", "ShipCity", "ShipState", "ShipCountry", "ShipZip", "ShipPhone",
        "Tax1Name", "Tax2Name", "PaymentType", "PaymentRef", "AuthCode", "DateCreated", "DateModified", "ModifiedBy",
        "PrintCount", "Taxable", "Email", "AltEmail", "Channel", "Gratuity", "SubTotal", "Reference", "Memo", "OnlineDate"}

    Public Property OrderNumber As Integer
    ''' <summary>
    ''' Neither constructor sets OnlineID, ProjectTitle, InitOrdTax1, AllowText or OnlineTip, so the
    ''' caller assigns them before InsertOnline; otherwise 0, Nothing or False is written.
    ''' </summary>
    Public Property OnlineID As Integer
    Public Property ProjectTitle As String
    Public Property InitOrdTax1 As Decimal
    Public Property InitOrdTax2 As Decimal
    Public Property AllowText As Boolean
    Public Property OnlineTip As Decimal

    Public Sub New(ByVal myConnString As String)
        da = New DataAccess(myConnString)
        connString = myConnString
    End Sub

    ''' <summary>
    ''' Holds a new order. An order number of 0 takes the next free number of the orders table.
    ''' </summary>
    Public Sub New(ByVal myConnString As String, ByVal orderNumber As Integer, ByVal source As String, ByVal readyTime As Date, ByVal customerID As Integer,
                   ByVal company As String, ByVal firstName As String, ByVal lastName As String, ByVal address1 As String,
                   ByVal address2 As String, ByVal city As String, ByVal state As String, ByVal country As String,
                   ByVal zip As String, ByVal phone As String, ByVal phoneExt As String, ByVal tableNo As Integer,
                   ByVal guests As Integer, ByVal takenBy As String, ByVal serverName As String, ByVal charges As Decimal,
                   ByVal paid As Integer, ByVal discount As Decimal, ByVal deposit As Decimal, ByVal status As String,
                   ByVal voided As Boolean, ByVal tendered As Decimal, ByVal changeDue As Decimal, ByVal stationNo As Integer,
                   ByVal notes As String, ByVal shipCompany As String, ByVal shipFirstName As String,
                   ByVal shipLastName As String, ByVal shipAddress1 As String, ByVal shipAddress2 As String,
                   ByVal shipCity As String, ByVal shipState As String, ByVal shipCountry As String, ByVal shipZip As String,
                   ByVal shipPhone As String, ByVal tax1Name As String, ByVal tax2Name As String, ByVal paymentType As String,
                   ByVal paymentRef As String, ByVal authCode As String, ByVal dateCreated As Date, ByVal dateModified As Date,
                   ByVal modifiedBy As String, ByVal printCount As Integer, ByVal taxable As Boolean,
                   ByVal initOrdTax2 As Decimal, ByVal email As String, ByVal altEmail As String, ByVal channel As String,
                   ByVal gratuity As Decimal, ByVal subTotal As Decimal, ByVal reference As String, ByVal memo As String,
                   ByVal onlineDate As Date)
        Me.New(myConnString)
        ' The next number is only read, nothing reserves it. With orders 1 and 2 stored the query
        ' gives 3, and an empty table gives IFNULL(NULL, 0) + 1 = 1. Two orders built before
        ' either is written therefore get the same number.
        If orderNumber = 0 Then
            orderNumber = CInt(da.PerformCommand("SELECT IFNULL(MAX(OrderNumber), 0) + 1 FROM tblorders", CommandType.Text, Nothing))
        End If
        Me.OrderNumber = orderNumber
        ' Besides OrderNumber, this is the only property the long constructor sets.
        Me.InitOrdTax2 = initOrdTax2
        values = New Object() {source, readyTime, customerID, company, firstName, lastName, address1, address2, city, state, country, zip, phone,
            phoneExt, tableNo, guests, takenBy, serverName, charges, paid, discount, deposit, status, voided, tendered,
            changeDue, stationNo, notes, shipCompany, shipFirstName, shipLastName, shipAddress1, shipAddress2, shipCity,
            shipState, shipCountry, shipZip, shipPhone, tax1Name, tax2Name, paymentType, paymentRef, authCode, dateCreated,
            dateModified, modifiedBy, printCount, taxable, email, altEmail, channel, gratuity, subTotal, reference, memo,
            onlineDate}
    End Sub

    Public Function CheckOnlineID(ByVal onlineID As Integer) As Boolean
        Try
            Dim p() As MySqlParameter = {New MySqlParameter("@OnlineID", onlineID)}
            ' COUNT(*) arrives as a 64-bit integer and CInt narrows it; any count above zero means
            ' an order with this online id is already in tblorders.
            Return CInt(da.PerformCommand("SELECT COUNT(*) FROM tblorders WHERE OnlineID = @OnlineID", CommandType.Text, p)) > 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the order row and its detail rows in one transaction, all under the order's current
    ''' number.
    ''' </summary>
    Public Sub InsertOnline(ByVal order As ClsOrders, ByVal details() As ClsOrderDetails, ByVal computerName As String)
        Try
            ' The order argument is what gets written; Me only supplies its DataAccess connection,
            ' so a call such as order.InsertOnline(order, ...) writes through order's own
            ' connection.
            Dim strSQL As New List(Of String)
            Dim commandTypes As New List(Of CommandType)
            Dim detailParameters As New List(Of Array)
            For Each detail As ClsOrderDetails In details
                ' Each detail is renumbered to the order's current number, so details built under
                ' an older number still land under this order. This changes the caller's detail
                ' objects.
                detail.OrderNumber = order.OrderNumber
                ' Every detail uses the same INSERT text; only its parameter array differs.
                strSQL.Add(InsertText("tblorderdetails", ClsOrderDetails.columns))
                commandTypes.Add(CommandType.Text)
                ' GetValues runs after the renumbering, so the new OrderNumber is the value bound.
                detailParameters.Add(Parameters(ClsOrderDetails.columns, detail.GetValues))
            Next
            ' These eight values match the first eight column names by position: InitOrdTax1 goes
            ' to Tax1, OnlineTip to Tip, and computerName to ComputerName.
            Dim orderValues() As Object = {order.OrderNumber, order.OnlineID, order.ProjectTitle, order.InitOrdTax1, order.InitOrdTax2,
                                           order.AllowText, order.OnlineTip, computerName}
            ' The order row is inserted first and the details follow in array order, all inside
            ' one transaction. If any insert throws, the rollback leaves neither the order nor any
            ' of its details.
            da.PerformCommandTrans(InsertText("tblorders", columns), CommandType.Text, Parameters(columns, orderValues.Concat(order.values).ToArray),
                                   strSQL.ToArray, commandTypes.ToArray, detailParameters.ToArray)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Friend Shared Function InsertText(ByVal table As String, ByVal columnNames() As String) As String
        Return "INSERT INTO " & table & " (" & String.Join(", ", columnNames) & ") VALUES (@" & String.Join(", @", columnNames) & ")"
    End Function

    ''' <summary>
    ''' Pairs name i with value i. Extra values are ignored, fewer values throw
    ''' IndexOutOfRangeException, and an empty name array gives an empty parameter array.
    ''' </summary>
    Friend Shared Function Parameters(ByVal columnNames() As String, ByVal columnValues() As Object) As MySqlParameter()
        Dim p(columnNames.Length - 1) As MySqlParameter
        For i As Integer = 0 To columnNames.Length - 1
            p(i) = New MySqlParameter("@" & columnNames(i), columnValues(i))
        Next
        Return p
    End Function

End Class
