' A background service polls a second database on a timer for new online orders and copies each
' one, with its item, modifier and promo lines, into the local orders store. OnStart builds the
' shared data access and starts the timer. Each tick stops the timer, runs the import and restarts
' it, even when the import fails, so a slow run is not entered again by the next tick. The fields
' da and Evnt hold the connection and event logger that every logging helper reuses, and each
' helper tests da before writing an event.
Imports BusinessObjects
Public Class MimeFen
    ''' <summary>
    ''' Built from settings when the instance is created; Convert Zero Datetime makes zero dates
    ''' read back as DateTime.MinValue instead of failing to convert.
    ''' </summary>
    Private myConnString As String = "Server=" & My.Settings.Server & ";Port=" & My.Settings.Port & ";Uid=" & My.Settings.User & ";Pwd=" & My.Settings.Password & ";Database=" & My.Settings.DB & ";Convert Zero Datetime=True"
    ''' <summary>
    ''' Uses the same credentials as the main string but its own server and port settings and a
    ''' fixed database; it is used only for the remote order source.
    ''' </summary>
    Private cbeConnString = "Server=" & My.Settings.CLServer & ";Port=" & My.Settings.CLPort & ";Uid=" & My.Settings.User & ";Pwd=" & My.Settings.Password & ";Database=elronix_click2order;Convert Zero Datetime=True"
    ''' <summary>
    ''' Set by InitializeDataAccess; until then the logging helpers' TestConnection call throws, and
    ''' they swallow that error.
    ''' </summary>
    Private da As DataLayer.DataAccess
    ''' <summary>
    ''' Field initialisers run in declaration order, so myConnString is already built when this
    ''' logger is created.
    ''' </summary>
    Private Evnt As ClsEvent = New ClsEvent(myConnString)
    Private cmpName As String = System.Environment.MachineName
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Passing False selects the "Initialized" wording of the start-up event.
        InitializeLoad(False)
    End Sub
    Public Sub InitializeDataAccess(connString As String)
        ' Errors are skipped, so a failed setup leaves da unchanged, possibly Nothing, and later
        ' event logging quietly does nothing.
        On Error Resume Next
        ClsSC.InitializeConnection(connString)
        da = ClsSC.RetrieveConnection()
    End Sub
    Private Sub InitializeLoad(reinit As Boolean)
        Try
            InitializeDataAccess(myConnString)
            TimerMain.Interval = My.Settings.Interval
            ' Interval is in milliseconds, so 60000 is logged as 60 seconds.
            Dim tinterval As Double = TimerMain.Interval / 1000
            InsertInitialLogEvent(tinterval, reinit)
            TimerMain.Start()
        Catch ex As Exception
            ' The timer starts even if setup failed, so polling still runs.
            TimerMain.Start()
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty string when a response arrives within 15 seconds, otherwise the exception
    ''' text. The protocol settings are process-wide and affect every later request.
    ''' </summary>
    Public Function IsConnectionAvailable(url As String) As String
        Dim Uri As New Uri(url)
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.SystemDefault
        Dim Request As System.Net.WebRequest
        Request = System.Net.WebRequest.Create(Uri)
        Request.Timeout = 15000
        Dim Response As System.Net.WebResponse = Nothing
        Try
            Response = Request.GetResponse
            Response.Close()
            Request = Nothing
            Return ""
        Catch ex As Exception
            Request = Nothing
            Return ex.Message
        End Try
    End Function
    Private Sub TimerMain_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles TimerMain.Elapsed
        Try
            ' Stopping first means a long import cannot overlap with the next Elapsed event; the
            ' timer restarts on both paths.
            TimerMain.Stop()
            CheckWooComOrders()
            TimerMain.Start()
        Catch ex As Exception
            TimerMain.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Each call reads new remote orders, skips any whose online id is already stored, maps the
    ''' rest into an order plus detail rows, and inserts them. A failure on one order is logged,
    ''' flagged and rejected while the loop goes on. Only a failure outside the loop reaches the
    ''' caller.
    ''' </summary>
    Private Sub CheckWooComOrders()
        Try
            Dim ordLogic As New ClsOrders(myConnString)
            Dim crLogic As New ClsCR(myConnString)

            Dim crInfo As ClsCR
            crInfo = crLogic.GetSingleItem
            Dim onlinePlatform As String = crInfo.OnlineAddress

            Dim cbeLogic As New clsCBEats(cbeConnString)

            ' If the remote database cannot be reached, one error event is logged and the tick
            ' ends early, so no order-check event is written.
            Try
                Dim cbeDa As New DataLayer.DataAccess(cbeConnString)
                cbeDa.TestConnection()
            Catch ex As Exception
                Dim MyEVNT As New ClsEvent(myConnString)
                MyEVNT.Insert("RTZ", "", "Error", "Click2Pay", ex.Message, cmpName, ex.Message, 0, 0)
                Return
            End Try

            Dim orders As Data.DataTable = cbeLogic.GetNewOrders.Tables(0)
            Dim taxLogic As New ClsTax(myConnString)
            Dim taxInfo As ClsTax
            taxInfo = taxLogic.GetTaxInfo

            For Each drData As DataRow In orders.Rows
                Try
                    Dim onlineOrder = cbeLogic.GetSingleItem(drData)
                    ' This check keeps an order from being imported twice across ticks.
                    If Not ordLogic.CheckOnlineID(onlineOrder.pkid) Then
                        Dim initSource As String = "Pick Up"
                        Dim initOrdSub As Decimal = Decimal.Zero
                        Dim initOrdTax1 As Decimal = Decimal.Zero
                        Dim initOrdTax2 As Decimal = Decimal.Zero
                        Dim initIsTaxable As Boolean = False
                        Dim initOrdTip As Decimal = Decimal.Zero
                        Dim initReadyTime As Date = Now()
                        ' For a Date, Nothing means the default value, so only a set pickup time
                        ' gives a "Time Call" source and a scheduled ready time. Any type other
                        ' than "pickup" counts as delivery.
                        If onlineOrder.PickUpTime <> Nothing Then
                            initReadyTime = onlineOrder.PickUpTime
                            If onlineOrder.OrderType = "pickup" Then
                                initSource = "Time Call Pick Up"
                            Else
                                initSource = "Time Call Del"
                            End If
                        Else
                            If onlineOrder.OrderType = "pickup" Then
                                initSource = "Pickup"
                            Else
                                initSource = "Delivery"
                            End If
                        End If

                        ' The remainder not explained by the listed parts. Example: collect 50,
                        ' delivery 5, tip 4, taxes 4.55, subtotal 35 gives 1.45 extra, so
                        ' initOrdSub is 6.45, and at a 0.10 rate its tax is 0.645, making
                        ' initOrdSub 7.095.
                        Dim extraCharge As Decimal = onlineOrder.CollectAmount - (onlineOrder.DeliveryCharge + onlineOrder.NetTip + onlineOrder.Taxes + onlineOrder.SubTotal)
                        initOrdSub = onlineOrder.DeliveryCharge
                        initOrdSub += extraCharge
                        initOrdTax1 = initOrdSub * taxInfo.taxTax1Rate
                        initOrdSub += initOrdTax1

                        ' The tip stays separate from initOrdSub so the items amount below can
                        ' subtract both.
                        initOrdTip = onlineOrder.NetTip

                        Dim paidOnline As Boolean = onlineOrder.PaymentMethod = "online_payment"

                        Dim phoneDigits As String = ""
                        ' Keeps only digit characters, so "(555) 123-4567" becomes "5551234567"
                        ' before it is cut to 10.
                        For Each character In onlineOrder.CustomerTelephone
                            If IsNumeric(character) Then
                                phoneDigits = phoneDigits & character
                            End If
                        Next
                        ' Splits on single spaces and uses only the first two parts, so "Ann Marie
                        ' Lee" gives first "Ann" and last "Marie".
                        Dim nameParts As String() = Split(onlineOrder.CustomerName, " ")
                        Dim firstname As String = If(nameParts.Count > 0, nameParts(0), "")
                        Dim lastname As String = If(nameParts.Count > 1, nameParts(1), "")

                        ' Only an address with exactly four comma parts fills these fields;
                        ' otherwise all four stay blank. The parts are not trimmed.
                        Dim addressParts As String() = Split(onlineOrder.CustomerAddress, ",")
                        Dim address1 As String = ""
                        Dim city As String = ""
                        Dim state As String = ""
                        Dim zipcode As String = ""
                        If addressParts.Count = 4 Then
                            address1 = addressParts(0)
                            city = addressParts(1)
                            state = addressParts(2)
                            zipcode = addressParts(3)
                        End If
                        ' Left cuts each text to its column width. The charges amount is
                        ' initOrdSub plus the tip, and a later argument passes Total minus both,
                        ' so the two amounts add up to the order total. Billing and shipping get
                        ' the same name and address.
                        Dim insertOrder As New ClsOrders(myConnString, 0, initSource, initReadyTime, 0, Left("", 45),
                                                         Left(firstname, 20), Left(lastname, 35), Left(address1, 40),
                                                         Left("", 40), Left(city, 35), Left(state, 20),
                                                         "", Left(zipcode, 20), Left(phoneDigits, 10), "", 0, 0, "chewslocal", "chewslocal",
                                                         initOrdSub + initOrdTip, If(paidOnline, 1, 0), 0, 0, "Ordered", False, 0, 0, 0,
                                                         "", Left("", 45), Left(firstname, 20), Left(lastname, 35), Left(address1, 40),
                                                         Left("", 40), Left(city, 35), Left(state, 20), "",
                                                         Left(zipcode, 20), "",
                                                         "HST", "GST", "", "", "", Now, Now, "", 0, initIsTaxable, initOrdTax2, Left(onlineOrder.CustomerEmailAddress, 75), "", "online",
                                                         0, onlineOrder.Total - initOrdTip - initOrdSub, "", "", onlineOrder.DateAdded)
                        insertOrder.OnlineID = onlineOrder.pkid
                        insertOrder.ProjectTitle = onlineOrder.DeliveryInstructions
                        ' Holds the order's tax minus the tax already put on the charges, which is
                        ' the share left for the item lines.
                        insertOrder.InitOrdTax1 = onlineOrder.Taxes - initOrdTax1
                        insertOrder.InitOrdTax2 = Decimal.Zero
                        insertOrder.AllowText = False
                        insertOrder.OnlineTip = initOrdTip

                        ' Sized for one row per item; modifier and promo rows grow the array one
                        ' slot at a time.
                        Dim OrderDetails(onlineOrder.ItemsJSON.Count - 1) As ClsOrderDetails 'Tell the order details how many items it needs
                        Dim detailIndex As Integer = 0
                        Dim initSequence As Integer = 1
                        Dim totalModTaxes As Decimal = 0

                        For Each item As ItemsJSON In onlineOrder.ItemsJSON
                            ' The item price includes its modifiers, which are taken out one by
                            ' one below.
                            Dim priceWithMods = item.price
                            Dim theTax As Decimal = 0
                            ' Remembers this item's slot, because detailIndex moves on past its
                            ' modifier rows before the price and tax are fixed.
                            Dim itemIndex = detailIndex
                            ' Created with a provisional price and zero tax; both are set again
                            ' after the modifiers have been subtracted.
                            OrderDetails(detailIndex) = New ClsOrderDetails(myConnString, 0, 'Found the order number
                                                                             insertOrder.OrderNumber,
                                                          item.original_quantity, item.original_quantity,
                                                          Left(item.id, 18), Left(item.name, 75), "", 0, False,
                                                          priceWithMods, theTax, Decimal.Zero, Decimal.Zero, False,
                                                          Decimal.Zero, Decimal.Zero, 0, False, False, 0, False,
                                                          initSequence, True, 0, 0, "", False, 0, 0, "",
                                                          Decimal.Zero, item.price, 0, 0, False, "EA", False,
                                                          1, 1, "", priceWithMods, "", "", item.original_quantity, 1, taxInfo.taxTax1Rate,
                                                          Decimal.Zero, Decimal.Zero, detailIndex + 1, 0, 0, Now, Now, "", insertOrder.OrderNumber, "", "", False, "")
                            detailIndex += 1
                            If item.inventory.Count > 0 Then
                                For Each modifier As OrderInventory In item.inventory
                                    priceWithMods = priceWithMods - modifier.price
                                    Dim modTax = Decimal.Zero
                                    If item.taxable Then
                                        modTax = modifier.price * taxInfo.taxTax1Rate
                                    End If
                                    totalModTaxes += modTax
                                    ' ReDim with the old length as the upper bound adds exactly
                                    ' one slot.
                                    ReDim Preserve OrderDetails(OrderDetails.Count)
                                    ' A modifier row has quantity 1, its own price, and tax only
                                    ' when its parent item is taxable.
                                    OrderDetails(detailIndex) = New ClsOrderDetails(myConnString, 0, 'Found the order number
                                                                                      insertOrder.OrderNumber,
                                                                   1, 1,
                                                                   "", Left(modifier.name, 75), "", 0, False,
                                                                   modifier.price, modTax, Decimal.Zero, Decimal.Zero, False,
                                                                   Decimal.Zero, Decimal.Zero, 0, False, False, 0, False,
                                                                   initSequence, True, 0, 0, "", False, 0, 0, "",
                                                                   Decimal.Zero, modifier.price, 0, 0, False, "EA", False,
                                                                   1, 1, "", modifier.price, "", "", 1, 1, taxInfo.taxTax1Rate,
                                                                   Decimal.Zero, Decimal.Zero, detailIndex + 1, 0, 0, Now, Now, "", insertOrder.OrderNumber, "", "", False, "")
                                    detailIndex += 1
                                Next
                            End If
                            ' Tax is taken on the line total before it is divided into a unit
                            ' price. Example: price 12, quantity 2, one modifier at 2 gives 10,
                            ' tax 1.00 at a 0.10 rate, and a unit price of 5.
                            If item.taxable Then
                                theTax = Decimal.Multiply(priceWithMods, taxInfo.taxTax1Rate)
                            End If
                            totalModTaxes += theTax
                            priceWithMods = priceWithMods / item.original_quantity
                            OrderDetails(itemIndex).odPrice = priceWithMods
                            OrderDetails(itemIndex).odListPrice = priceWithMods
                            OrderDetails(itemIndex).odOrigPrice = priceWithMods
                            OrderDetails(itemIndex).odTax1Charge = theTax
                            ' Rows of one item and its modifiers share a sequence number, which
                            ' rises once per item.
                            initSequence += 1
                        Next
                        ' A promo becomes one extra row with a negative price and negative tax, so
                        ' it lowers both totals.
                        If Not onlineOrder.PromoTotal = 0 Then
                            ReDim Preserve OrderDetails(OrderDetails.Count)
                            Dim theTax As Decimal = onlineOrder.PromoTotal * taxInfo.taxTax1Rate * Decimal.MinusOne
                            OrderDetails(detailIndex) = New ClsOrderDetails(myConnString, 0, 'Found the order number
                                                                                  insertOrder.OrderNumber,
                                                               1, 1,
                                                               "", String.Format("Promo Code: {0}", onlineOrder.PromoName), "", 0, False,
                                                               onlineOrder.PromoTotal * Decimal.MinusOne, theTax, Decimal.Zero, Decimal.Zero, False,
                                                               Decimal.Zero, Decimal.Zero, 0, False, False, 0, False,
                                                               initSequence, True, 0, 0, "", False, 0, 0, "",
                                                               Decimal.Zero, onlineOrder.PromoTotal * Decimal.MinusOne, 0, 0, False, "EA", False,
                                                               1, 1, "", onlineOrder.PromoTotal * Decimal.MinusOne, "", "", 1, 1, taxInfo.taxTax1Rate,
                                                               Decimal.Zero, Decimal.Zero, detailIndex + 1, 0, 0, Now, Now, "", insertOrder.OrderNumber, "", "", False, "")
                            totalModTaxes += theTax
                        End If
                        ' Rounding leaves per-line taxes off from the order's tax; the difference
                        ' goes onto the first row. Example: order tax 4.55 and computed 4.54 puts
                        ' 0.01 more on row 0. With no items and no promo there is no row 0, so
                        ' this throws and the per-order handler deals with the order.
                        If Not onlineOrder.Taxes = totalModTaxes + initOrdTax1 Then
                            Dim dif As Decimal = onlineOrder.Taxes - (totalModTaxes + initOrdTax1)
                            OrderDetails(0).odTax1Charge += dif
                        End If

                        Try
                            insertOrder.InsertOnline(insertOrder, OrderDetails, cmpName)
                        Catch ex As Exception
                            ' When the order number is taken, the insert is tried once more with
                            ' the next number; a second failure goes to the per-order handler.
                            If ex.Message.Contains("Duplicate") Then
                                Try
                                    insertOrder.OrderNumber += 1
                                    insertOrder.InsertOnline(insertOrder, OrderDetails, cmpName)
                                Catch exx As Exception
                                    Throw exx
                                End Try
                            Else
                                Throw ex
                            End If
                        End Try
                    End If
                Catch ex As Exception
                    ' For any failure on one order, an error event is logged, a flag is set with
                    ' the remote id, and the order is rejected at the source, so it is not offered
                    ' again.
                    Dim MyEVNT As New ClsEvent(myConnString, "RTS", "RTS", "Error", "Click2Pay", "Error Retrieving ChewsLocal Order No " & drData("pkid").ToString & " Contact Support", cmpName, ex.Message)
                    MyEVNT.InsertFlag(drData("pkid").ToString)
                    cbeLogic.RejectOrder(drData("pkid").ToString)
                End Try
            Next
            ' Writes the success event only after every row has been handled.
            InsertOrderCheck()
        Catch ex As Exception
            ' Logged here and then rethrown; the timer handler catches it and restarts the timer.
            Dim MyEVNT As New ClsEvent(myConnString)
            MyEVNT.Insert("RTS", "", "Error", "Click2Pay", ex.Message, cmpName, ex.Message, 0, 0)
            Throw ex
        End Try
    End Sub

#Region "Event Handling"
    ''' <summary>
    ''' Every error is swallowed, so a missing connection or failed insert never stops the polling.
    ''' </summary>
    Private Sub InsertOrderCheck()
        Try
            da.TestConnection()
            Try
                Evnt.Insert("RTS", "RTS", "Order Check", "Click2Pay", "Successful Click2Pay Order Check: Auto", cmpName, "", 0, 0)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the start event only if the connection test passes; reinit picks the "Re-Initialized"
    ''' text, and all errors are swallowed.
    ''' </summary>
    Private Sub InsertInitialLogEvent(tinterval As Double, reinit As Boolean)
        Try
            da.TestConnection()
            Try
                If reinit Then
                    Evnt.Insert("RTS", "RTS", "Application", "Click2Pay", "Re-Initialized ElroNix Click2Pay Order Checking Service With Timer Interval of " & tinterval & " Seconds", cmpName, "", 0, 0)
                Else
                    Evnt.Insert("RTS", "RTS", "Application", "Click2Pay", "Initialized ElroNix Click2Pay Order Checking Service With Timer Interval of " & tinterval & " Seconds", cmpName, "", 0, 0)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same as InsertInitialLogEvent except for the first code passed to Insert.
    ''' </summary>
    Private Sub InsertInitialLogEventRX(tinterval As Double, reinit As Boolean)
        Try
            da.TestConnection()
            Try
                If reinit Then
                    Evnt.Insert("RZZ", "RTS", "Application", "Click2Pay", "Re-Initialized ElroNix Click2Pay Order Checking Service With Timer Interval of " & tinterval & " Seconds", cmpName, "", 0, 0)
                Else
                    Evnt.Insert("RXX", "RTS", "Application", "Click2Pay", "Initialized ElroNix Click2Pay Order Checking Service With Timer Interval of " & tinterval & " Seconds", cmpName, "", 0, 0)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Logs before stopping the timer; an import already running is not cut short.
    ''' </summary>
    Protected Overrides Sub OnStop()
        InsertStopServiceEvent()
        TimerMain.Stop()
    End Sub

    ''' <summary>
    ''' Like the other helpers, it writes nothing and raises nothing when the connection test fails.
    ''' </summary>
    Private Sub InsertStopServiceEvent()
        Try
            da.TestConnection()
            Try
                Evnt.Insert("RTS", "RTS", "Application", "Click2Pay", "Stopped ElroNix Click2Pay Order Checking Service", cmpName, "", 0, 0)
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
