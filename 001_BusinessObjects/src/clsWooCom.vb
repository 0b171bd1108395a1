Imports DataLayer
Imports MySql.Data.MySqlClient
Public Class clsWooCom
    Dim da As DataAccess
    Dim connString As String

    ''' <summary>
    ''' Each instance builds its own DataAccess from the connection string, separate from the shared
    ''' one held by ClsSC.
    ''' </summary>
    Public Sub New(ByVal myConnString As String)
        da = New DataAccess(myConnString)
        connString = myConnString
    End Sub

    Public Sub Import(ByVal items As String)
        Dim insertSql As String
        Try


            ' Names the 38 target columns in order; the VALUES list appended below must supply its
            ' values in this same column order.
            insertSql = "INSERT INTO redtail.tblwoocom (`Type`, `SKU`, `Name`, `Published`, `IsFeatured`, `VisibilityinCatalog`, `ShortDescription`, `Description`, `DateSalePriceStarts`, `DateSalePriceEnds`, `TaxStatus`, `TaxClass`, `InStock`, `Stock`, `LowStockAmount`, `BackOrdersAllowed`, `SoldIndividually`, `Weight`, `Length`, `Width`, `Height`, `AllowCustomerReviews`, `PurchaseNote`, `SalePrice`, `RegularPrice`, `Categories`, `Tags`, `ShippingClass`, `Images`, `DownloadLimit`, `DownloadExpiryDays`, `Parent`, `GroupedProducts`, `UpSells`, `CrossSells`, `ExternalURL`, `ButtonText`, `Position`) VALUES "

            ' items is appended as-is, so it must already be a complete SQL VALUES list, for
            ' example "(...),(...)", where each tuple gives 38 literal values.
            insertSql = insertSql + items

            ' Parallel single-element arrays: index 0 pairs the built SQL text with
            ' CommandType.Text and with no parameters.
            Dim strSQL(0) As String
            Dim commandTypes(0) As CommandType
            Dim parameters(0) As Array
            strSQL(0) = insertSql
            commandTypes(0) = CommandType.Text
            parameters(0) = Nothing

            ' Passes the usp_DeleteWooCom stored procedure together with the statement arrays to
            ' PerformCommandTrans.
            da.PerformCommandTrans("usp_DeleteWooCom", CommandType.StoredProcedure, Nothing, strSQL, commandTypes, parameters)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function GetRMGCS(ByVal iBDate As Date, ByVal iEDate As Date, ByVal iMID As String) As Decimal
        Dim p(2) As MySqlParameter
        Dim rtn As Decimal

        Try
            ' The parameter names iBDate, iEDate and iMID are matched by name against the
            ' procedure's arguments, so renaming one here alone breaks the binding.
            p(0) = New MySqlParameter("iBDate", iBDate)
            p(1) = New MySqlParameter("iEDate", iEDate)
            p(2) = New MySqlParameter("iMID", iMID)

            rtn = da.PerformCommand("usp_ARMGCSAmt", CommandType.StoredProcedure, p)

            Return rtn
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
