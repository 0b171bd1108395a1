Imports System.Net
Imports System.Threading

''' <summary>
''' Runs the MimeFen service in the test process against the redtail database and the
''' elronix_click2order.orders table. The tests check the events, orders and detail rows its timer
''' ticks write, how it handles failing input, and its connection probe. Every test starts from
''' Reset, and tests run one at a time as Db sets.
''' </summary>
Public Class ServiceTests

    ''' <summary>MimeFen as mono-service runs it: started, ticking each second, stopped.</summary>
    Private Class Service
        Inherits MimeFen.MimeFen

        ''' <summary>
        ''' The shared constructor runs once, before the first Service is built, so every test's
        ''' service ticks each second. The settings object is reached by reflection because its type
        ''' is not visible from this assembly.
        ''' </summary>
        Shared Sub New()
            ' The test host has no entry assembly whose config Mono would read, so the settings are given here.
            Dim settings As Object = Type.GetType("MimeFen.My.MySettings, MimeFen").GetProperty("Default").GetValue(Nothing)
            ' The interval is in milliseconds as a Double; the start event reports 1000.0 as "1
            ' Seconds".
            settings("Interval") = 1000.0
            settings("Password") = "<password>"
        End Sub

        Public Sub StartService()
            ' OnStart and OnStop are protected ServiceBase members, reachable only from this
            ' subclass; the start arguments are Nothing.
            OnStart(Nothing)
        End Sub

        Public Sub StopService()
            Thread.Sleep(300) ' lets a tick that has just logged its check return first
            OnStop()
        End Sub
    End Class

    ''' <summary>
    ''' Describes one item: a pizza, quantity 2, priced 20.00 in total, with two modifiers. Extra
    ''' Cheese is 2.00 and marked taxable; Olives is 1.50 with no taxable key. Each modifier has an
    ''' empty inventory.
    ''' </summary>
    Private Const Items As String = "[{""id"":""P1"",""name"":""Pizza"",""original_quantity"":2,""price"":20.00,""taxable"":true,""inventory"":[" &
        "{""id"":""M1"",""name"":""Extra Cheese"",""price"":2.00,""taxable"":true,""inventory"":[]},{""id"":""M2"",""name"":""Olives"",""price"":1.50,""inventory"":[]}]}]"

    Public Sub New()
        Reset()
    End Sub

    Private Shared Function AddOnlineOrder(ByVal orderType As String, ByVal pickupTime As Object, ByVal collect As Decimal, ByVal delivery As Decimal,
                                           ByVal tip As Decimal, ByVal taxes As Decimal, ByVal subTotal As Decimal, ByVal promo As Decimal,
                                           ByVal payment As String, ByVal name As String, ByVal items As String) As Integer
        Return CInt(Scalar("INSERT INTO elronix_click2order.orders (order_type, pickup_time, collect_amount, delivery_charge, net_tip, taxes,
                            sub_total, total, promo_total, promo_name, payment_method, delivery_instructions, customer_name, customer_telephone,
                            customer_address, customer_email, items) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p2, @p7, @p8, @p9, @p10, @p11,
                            @p12, @p13, @p14, @p15); SELECT LAST_INSERT_ID()", orderType, pickupTime, collect, delivery, tip, taxes, subTotal, promo,
                            "SAVE5", payment, "Ring twice", name, "(555) 123-4567", "1 Main St,Springfield,ON,A1B 2C3", "ann@example.com", items))
    End Function

    Private Shared Sub WaitFor(ByVal sql As String, ByVal count As Long)
        ' Polls every 100 ms for up to 30 seconds. On timeout it returns without failing, and the
        ' asserts that follow report the shortfall.
        Dim until As Date = Now.AddSeconds(30)
        While CLng(Scalar(sql)) < count AndAlso Now < until
            Thread.Sleep(100)
        End While
    End Sub

    Private Shared Function OrderChecks() As Long
        ' Counts the automatic order-check success events; the tests expect one per tick.
        Return CLng(Scalar("SELECT COUNT(*) FROM tblevents WHERE Message = 'Successful Click2Pay Order Check: Auto'"))
    End Function

    <Fact>
    Public Sub StartLogsTheIntervalAndStopLogsItsEventAndEndsTheTicks()
        Dim svc As New Service
        svc.StartService()
        ' Starting must already have stored a connection that RetrieveConnection returns.
        Assert.NotNull(ClsSC.RetrieveConnection)
        ' The 1000.0 interval set in the shared constructor appears as "1 Seconds" in the start
        ' message.
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM tblevents WHERE EventType = 'Application' AND Message = " &
                                "'Initialized ElroNix Click2Pay Order Checking Service With Timer Interval of 1 Seconds'"))
        WaitFor("SELECT COUNT(*) FROM tblevents WHERE EventType = 'Order Check'", 1)
        svc.StopService()
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM tblevents WHERE Message = 'Stopped ElroNix Click2Pay Order Checking Service'"))
        ' After the stop, 2.5 seconds spans more than two intervals, so an unchanged count shows
        ' the timer no longer ticks.
        Dim checks As Long = OrderChecks()
        Thread.Sleep(2500)
        Assert.Equal(checks, OrderChecks())
    End Sub

    <Fact>
    Public Sub TickImportsEachNewOrderOnceWithItsRowsAndTaxes()
        ' The pickup order: collected 23.60, tip 1.00, taxes 2.60, subtotal 20.00, no pickup time,
        ' paid online.
        Dim pickup As Integer = AddOnlineOrder("pickup", DBNull.Value, 23.6D, 0, 1, 2.6D, 20, 0, "online_payment", "Ann Marie Lee", Items)
        ' The delivery order is due at 6:30 PM: collected 22, delivery charge 3, tip 2, taxes
        ' 1.80, subtotal 15 and promo 5, paid in cash, with one taxable Wings item.
        Dim delivery As Integer = AddOnlineOrder("delivery", #12/16/2026 6:30:00 PM#, 22, 3, 2, 1.8D, 15, 5, "cash", "Bob Stone",
                                                 "[{""id"":""W1"",""name"":""Wings"",""original_quantity"":1,""price"":15,""taxable"":true,""inventory"":[]}]")
        Dim svc As New Service
        svc.StartService()
        ' The wait stops after two ticks. The count of 2 in tblorders below shows the second tick
        ' did not import either order again.
        WaitFor("SELECT COUNT(*) FROM tblevents WHERE EventType = 'Order Check'", 2)
        svc.StopService()
        Assert.Equal(2L, OrderChecks())
        Dim order As String = "SELECT CONCAT_WS('|', Source, FirstName, LastName, Address1, City, Zip, Phone, Charges, Paid, Tax1, Tip, SubTotal, ProjectTitle, " &
                              "OrderNumber) FROM tblorders WHERE OnlineID = @p0"
        Dim details As String = "SELECT GROUP_CONCAT(CONCAT_WS('|', ItemID, Description, Quantity, Price, ListPrice, OrigPrice, Tax1Charge, Sequence, LineNo) " &
                                "ORDER BY LineNo SEPARATOR ' ; ') FROM tblorderdetails d JOIN tblorders o USING (OrderNumber) WHERE o.OnlineID = @p0"
        ' "Ann Marie Lee" becomes first name Ann and last name Marie, the comma-separated address
        ' fills Address1, City and Zip, and the phone keeps digits only. Tax1 2.60 is the sum of
        ' the detail taxes. SubTotal 22.60 = 20.00 + 2.60, and Charges 1.00 = 23.60 − 22.60. The
        ' order gets number 1 on the emptied table.
        Assert.Equal("Pickup|Ann|Marie|1 Main St|Springfield|A1B 2C3|5551234567|1.0000|1|2.6000|1.0000|22.6000|Ring twice|1", Scalar(order, pickup))
        ' The pizza row's unit price 8.25 = (20.00 − 2.00 − 1.50) / 2. Its tax is 16.50 × 0.13 =
        ' 2.145, Cheese 2.00 × 0.13 = 0.26 and Olives 1.50 × 0.13 = 0.195, which sum to 2.60. The
        ' modifier rows have an empty ItemID and take line numbers 2 and 3.
        Assert.Equal("P1|Pizza|2.0000|8.2500|8.2500|8.2500|2.1450|1|1 ; |Extra Cheese|1.0000|2.0000|2.0000|2.0000|0.2600|1|2 ; " &
                     "|Olives|1.0000|1.5000|1.5000|1.5000|0.1950|1|3", Scalar(details, pickup))
        ' The same identities hold here: Tax1 1.384 = 2.034 − 0.65 from the detail rows, SubTotal
        ' 16.384 = 15 + 1.384, and Charges 5.616 = 22 − 16.384. Paid is 0 for cash, and the order
        ' takes number 2.
        Assert.Equal("Time Call Del|Bob|Stone|1 Main St|Springfield|A1B 2C3|5551234567|5.6160|0|1.3840|2.0000|16.3840|Ring twice|2", Scalar(order, delivery))
        Assert.Equal("W1|Wings|1.0000|15.0000|15.0000|15.0000|2.0340|1|1 ; |Promo Code: SAVE5|1.0000|-5.0000|-5.0000|-5.0000|-0.6500|2|2",
                     Scalar(details, delivery))
        ' Exactly two order rows means neither online order was imported twice across the ticks.
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM tblorders"))
    End Sub

    <Fact>
    Public Sub TakenOrderNumberFailsAsDuplicateWritingNothingAndTheNextNumberTakesTheRows()
        ' Both orders are built with number 0 before either is written, so both read the same next
        ' number.
        Dim first As ClsOrders = NewOrder(), second As ClsOrders = NewOrder()
        Dim firstRows() As ClsOrderDetails = {NewDetail(first)}, secondRows() As ClsOrderDetails = {NewDetail(second)}
        first.InsertOnline(first, firstRows, "pc")
        ' The second insert fails on the taken number with a message containing "Duplicate", and
        ' the detail count stays at the first order's one row, so the failed transaction left none
        ' of its rows.
        Assert.Contains("Duplicate", Assert.ThrowsAny(Of Exception)(Sub() second.InsertOnline(second, secondRows, "pc")).Message)
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM tblorderdetails"))
        ' Bumping the order's number is enough, because InsertOnline renumbers the detail that was
        ' built under the old number.
        second.OrderNumber += 1
        second.InsertOnline(second, secondRows, "pc")
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM tblorderdetails WHERE OrderNumber = @p0", first.OrderNumber + 1))
    End Sub

    Private Shared Function NewOrder() As ClsOrders
        ' Order number 0 makes the constructor read the next free number; the other arguments are
        ' placeholders, apart from the source, the names and the dates.
        Return New ClsOrders(PosConnString, 0, "Pickup", Now, 0, "", "Ann", "Lee", "", "", "", "", "", "", "", "", 0, 0, "", "", 0, 0, 0, 0, "",
                             False, 0, 0, 0, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", Now, Now, "", 0, False, 0, "", "", "", 0, 0, "", "", Now)
    End Function

    Private Shared Function NewDetail(ByVal order As ClsOrders) As ClsOrderDetails
        ' The detail takes its order's number at build time; price, list price and original price
        ' are all 5.
        Return New ClsOrderDetails(PosConnString, 0, order.OrderNumber, 1, 1, "P1", "Pizza", "", 0, False, 5, 0, 0, 0, False, 0, 0, 0, False, False, 0,
                                   False, 1, True, 0, 0, "", False, 0, 0, "", 0, 5, 0, 0, False, "EA", False, 1, 1, "", 5, "", "", 1, 1, 0, 0, 0, 1, 0, 0,
                                   Now, Now, "", order.OrderNumber, "", "", False, "")
    End Function

    <Fact>
    Public Sub FailingOrderIsFlaggedAndRejectedWhileTheOthersGoOn()
        ' "[{not json" cannot be read as items, so this order must fail while the good one after
        ' it is still imported.
        Dim bad As Integer = AddOnlineOrder("pickup", DBNull.Value, 10, 0, 0, 0, 10, 0, "cash", "Bad Json", "[{not json")
        Dim good As Integer = AddOnlineOrder("pickup", DBNull.Value, 23.6D, 0, 1, 2.6D, 20, 0, "online_payment", "Ann Marie Lee", Items)
        Dim svc As New Service
        svc.StartService()
        WaitFor("SELECT COUNT(*) FROM tblevents WHERE EventType = 'Order Check'", 1)
        svc.StopService()
        ' The error event carries AppCode RTS and Flagged 1 with OnlineID set to the failing pkid,
        ' as ClsEvent.InsertFlag writes it.
        Assert.Equal("RTS|Error|Error Retrieving ChewsLocal Order No " & bad & " Contact Support|1",
                     Scalar("SELECT CONCAT_WS('|', AppCode, EventType, Message, Flagged) FROM tblevents WHERE OnlineID = @p0", bad))
        ' Rejecting the order keeps it out of GetNewOrders, so later ticks do not retry it.
        Assert.Equal("rejected", Scalar("SELECT status FROM elronix_click2order.orders WHERE pkid = @p0", bad))
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM tblorders WHERE OnlineID = @p0", good))
    End Sub

    <Fact>
    Public Sub UnreachableOnlineDatabaseLogsOneErrorAndTouchesNoOrder()
        ' The Finally restores the online database from its SQL file even when the service run
        ' throws, so later tests still find it.
        Scalar("DROP DATABASE elronix_click2order")
        Try
            Dim svc As New Service
            svc.StartService()
            WaitFor("SELECT COUNT(*) FROM tblevents WHERE EventType = 'Error'", 1)
            svc.StopService()
        Finally
            Scalar(DataFile("elronix_click2order.sql"))
        End Try
        ' Only one event other than the Application ones is logged, RTZ with type Error, and no
        ' order is written.
        Assert.Equal("RTZ|Error", Scalar("SELECT GROUP_CONCAT(CONCAT_WS('|', AppCode, EventType)) FROM tblevents WHERE EventType <> 'Application'"))
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM tblorders"))
    End Sub

    <Fact>
    Public Sub IsConnectionAvailableAnswersEmptyOnlyWhenTheAddressAnswers()
        ' Port 0 makes the system pick a free port; the TCP listener is stopped at once so
        ' HttpListener can take that port.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim web As New HttpListener
        web.Prefixes.Add("http://127.0.0.1:" & port & "/")
        web.Start()
        ' Answers exactly one request by closing an empty response.
        web.BeginGetContext(Sub(result) web.EndGetContext(result).Response.Close(), Nothing)
        Dim svc As New Service
        ' An empty string means the address answered; once the listener stops, any non-empty
        ' string is expected.
        Assert.Equal("", svc.IsConnectionAvailable("http://127.0.0.1:" & port & "/"))
        web.Stop()
        Assert.NotEqual("", svc.IsConnectionAvailable("http://127.0.0.1:" & port & "/"))
    End Sub

End Class
