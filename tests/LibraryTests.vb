''' <summary>
''' Checks the library against the redtail test database. The tests cover reading the tax row
''' (including null columns), replacing imported products and rolling back a failed import,
''' totalling RMGCS amounts by merchant and date range, the touch prompt form, and reading saved
''' order and distance JSON. The constructor's Reset empties the tables and seeds one tax row, so no
''' test depends on another.
''' </summary>
Public Class LibraryTests

    Public Sub New()
        ' xUnit creates a new instance for each Fact, so Reset runs before every test.
        Reset()
    End Sub

    <Fact>
    Public Sub GetTaxInfoReadsTheTaxRow()
        ' Reset seeds HST at 0.13 and GST; this adds the second rate, tax-on-tax and tax number
        ' that the assert reads back.
        Scalar("UPDATE tbltax SET Tax2Rate = @p0, TaxOnTax = @p1, TaxNo = @p2", 0.05D, True, 7)
        Dim tax As ClsTax = New ClsTax(PosConnString).GetTaxInfo
        Assert.Equal({"HST", "GST", "0.13", "0.05", "True", "7"},
                     {tax.taxTax1Name, tax.taxTax2Name, tax.taxTax1Rate.ToString("0.00"), tax.taxTax2Rate.ToString("0.00"), tax.taxTaxOnTax.ToString, tax.taxTaxNo})
    End Sub

    <Fact>
    Public Sub NullTaxColumnsReadAsZeroAndFalse()
        ' Nulls in these three columns must come back as 0, False and the string "0" instead of
        ' throwing.
        Scalar("UPDATE tbltax SET Tax1Rate = NULL, TaxOnTax = NULL, TaxNo = NULL")
        Dim tax As ClsTax = New ClsTax(PosConnString).GetTaxInfo
        Assert.Equal(0D, tax.taxTax1Rate)
        Assert.False(tax.taxTaxOnTax)
        Assert.Equal("0", tax.taxTaxNo)
    End Sub

    <Fact>
    Public Sub ImportReplacesTheProducts()
        Dim woo As New clsWooCom(PosConnString)
        ' The first import has the SKU renamed to OLD-1 and the second uses the real file. Finding
        ' only PZ-1 and WG-1 afterwards shows the second import replaced the products rather than
        ' adding to them.
        woo.Import(DataFile("woocom.txt").Replace("PZ-1", "OLD-1"))
        woo.Import(DataFile("woocom.txt"))
        Assert.Equal("PZ-1,WG-1", Scalar("SELECT GROUP_CONCAT(SKU ORDER BY SKU) FROM tblwoocom"))
    End Sub

    <Fact>
    Public Sub FailedImportLeavesTheProductsAsTheyWere()
        Dim woo As New clsWooCom(PosConnString)
        woo.Import(DataFile("woocom.txt"))
        ' A line with too few values makes Import throw, and the count staying at 2 shows the
        ' products from the earlier import survive.
        Assert.ThrowsAny(Of Exception)(Sub() woo.Import("('too', 'few', 'values')"))
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM tblwoocom"))
    End Sub

    <Fact>
    Public Sub GetRMGCSTotalsTheMerchantsAmountsInTheDates()
        ' M1 has 12.50 at 10:00 on 12/1, 7.25 at midnight on 12/31 and 1.00 on 11/30; M2 has 99.
        ' The expected 19.75 = 12.50 + 7.25, so both range ends count while the 11/30 row and the
        ' other merchant do not. An unknown merchant totals 0.
        Scalar("INSERT INTO tblrmgcs VALUES (@p0, @p1, @p2), (@p0, @p3, @p4), (@p0, @p5, @p6), (@p7, @p1, @p8)",
               "M1", #12/1/2026 10:00#, 12.5D, #12/31/2026#, 7.25D, #11/30/2026#, 1D, "M2", 99D)
        Dim woo As New clsWooCom(PosConnString)
        Assert.Equal(19.75D, woo.GetRMGCS(#12/1/2026#, #12/31/2026#, "M1"))
        Assert.Equal(0D, woo.GetRMGCS(#12/1/2026#, #12/31/2026#, "M9"))
    End Sub

    <Fact>
    Public Sub TouchPromptOpensWithItsIconAndOKClosesIt()
        Dim frm As New FrmTouchPrompts
        frm.Controls("Lbl").Text = "Order ready"
        frm.Show()
        ' The form must have loaded an icon 16 pixels wide.
        Assert.Equal(16, frm.Icon.Width)
        ' A form shown with Show is disposed when it closes, so IsDisposed proves that clicking
        ' CmdOK closed it.
        CType(frm.Controls("CmdOK"), Button).PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub WooCommerceOrderIsReadWithAllItsParts()
        Dim order As Order = New JavaScriptSerializer().Deserialize(Of Order)(DataFile("order.json"))
        Assert.Equal("727 John Toronto", order.Number & " " & order.Billing.First_name & " " & order.Shipping.City)
        Assert.Equal("2.6", order.Line_items(0).Taxes(0).Total)
        Assert.Equal("large", order.Line_items(0).Meta_data(0).Value)
        ' Price is the one Decimal amount on a line item, so this compares numbers, not strings.
        Assert.Equal(2D, order.Line_items(1).Price)
        Assert.Equal("HST 2.86", order.Tax_lines(0).Label & " " & order.Tax_lines(0).Tax_total)
        Assert.Equal("flat_rate", order.Shipping_lines(0).Method_id)
        ' Fee_lines' Total is compared as the Double 1.0.
        Assert.Equal(1.0, order.Fee_lines(0).Total)
        Assert.Equal(2D, order.Coupon_lines(0).Discount)
        Assert.Equal("yes", order.Meta_data(0).Value)
        Assert.EndsWith("/orders/727", order._Links.Self(0).Href)
    End Sub

    <Fact>
    Public Sub DistanceMatrixResponseIsRead()
        Dim response As GoogleResponse = New JavaScriptSerializer().Deserialize(Of GoogleResponse)(DataFile("distance.json"))
        Dim element As Element = response.Rows(0).Elements(0)
        Assert.Equal("Ottawa, ON, Canada", response.Destination_Addresses(0))
        ' The distance matrix gives Value as a whole number of metres, while Text is the readable
        ' form.
        Assert.Equal(449923, element.Distance.Value)
        Assert.Equal("4 hours 25 mins", element.Duration.Text)
    End Sub

End Class
