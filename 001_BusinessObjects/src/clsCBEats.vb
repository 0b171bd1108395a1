Imports System.Web.Script.Serialization
Imports DataLayer
Imports MySql.Data.MySqlClient
''' <summary>
''' Reads online orders from an orders table over the given connection and turns each row into an
''' instance. GetNewOrders returns the rows still marked new, GetSingleItem maps one row, and
''' RejectOrder moves an order out of the new status.
''' </summary>
Public Class clsCBEats
    Dim da As DataAccess
    Dim connString As String

    Public Property pkid As Integer
    Public Property OrderType As String
    Public Property PickUpTime As Date
    Public Property CollectAmount As Decimal
    Public Property DeliveryCharge As Decimal
    Public Property NetTip As Decimal
    Public Property Taxes As Decimal
    Public Property SubTotal As Decimal
    Public Property Total As Decimal
    Public Property PromoTotal As Decimal
    Public Property PromoName As String
    Public Property PaymentMethod As String
    Public Property DeliveryInstructions As String
    Public Property DateAdded As Date
    Public Property CustomerName As String
    Public Property CustomerTelephone As String
    Public Property CustomerAddress As String
    Public Property CustomerEmailAddress As String
    Public Property ItemsJSON As ItemsJSON()

    Public Sub New(ByVal myConnString As String)
        da = New DataAccess(myConnString)
        connString = myConnString
    End Sub

    ''' <summary>
    ''' The online orders whose status is still new, so that a rejected order is not returned again.
    ''' </summary>
    Public Function GetNewOrders() As DataSet
        Try
            Dim ds As New DataSet
            ' The adapter opens and closes its own connection from connString instead of using
            ' DataAccess. Ordering by pkid returns the lowest id first, and an empty result still
            ' fills one empty table.
            Using adapter As New MySqlDataAdapter("SELECT * FROM orders WHERE status = 'new' ORDER BY pkid", connString)
                adapter.Fill(ds)
            End Using
            Return ds
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The result is a new object; Me only contributes its connection string.
    ''' </summary>
    Public Function GetSingleItem(ByVal dr As DataRow) As clsCBEats
        Try
            Dim clsC As New clsCBEats(connString)
            Dim NullHelper As New ClsNullRowHelper
            ' Int and Dec turn database nulls into 0, while ToString turns a DBNull in the text
            ' columns into an empty string.
            clsC.pkid = NullHelper.Int(dr, "pkid")
            clsC.OrderType = dr("order_type").ToString
            ' A null pickup time leaves PickUpTime at Date's default value instead of failing the
            ' conversion.
            If Not IsDBNull(dr("pickup_time")) Then clsC.PickUpTime = dr("pickup_time")
            clsC.CollectAmount = NullHelper.Dec(dr, "collect_amount")
            clsC.DeliveryCharge = NullHelper.Dec(dr, "delivery_charge")
            clsC.NetTip = NullHelper.Dec(dr, "net_tip")
            clsC.Taxes = NullHelper.Dec(dr, "taxes")
            clsC.SubTotal = NullHelper.Dec(dr, "sub_total")
            clsC.Total = NullHelper.Dec(dr, "total")
            clsC.PromoTotal = NullHelper.Dec(dr, "promo_total")
            clsC.PromoName = dr("promo_name").ToString
            clsC.PaymentMethod = dr("payment_method").ToString
            clsC.DeliveryInstructions = dr("delivery_instructions").ToString
            ' Unlike pickup_time, date_added has no null check, so this column must hold a value
            ' for the row to map.
            clsC.DateAdded = dr("date_added")
            clsC.CustomerName = dr("customer_name").ToString
            clsC.CustomerTelephone = dr("customer_telephone").ToString
            clsC.CustomerAddress = dr("customer_address").ToString
            clsC.CustomerEmailAddress = dr("customer_email").ToString
            ' items must hold a JSON array of item objects; malformed text makes Deserialize
            ' throw, and GetSingleItem fails for that row.
            clsC.ItemsJSON = New JavaScriptSerializer().Deserialize(Of ItemsJSON())(dr("items").ToString)
            Return clsC
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub RejectOrder(ByVal pkid As Integer)
        Try
            Dim p() As MySqlParameter = {New MySqlParameter("@pkid", pkid)}
            ' Only the status changes and the row stays. Since GetNewOrders selects status 'new',
            ' the order is not returned again, and an unknown pkid simply updates nothing.
            da.PerformCommand("UPDATE orders SET status = 'rejected' WHERE pkid = @pkid", CommandType.Text, p)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
