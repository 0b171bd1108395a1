Imports DataLayer
Imports MySql.Data.MySqlClient
Public Class ClsTax

    Dim cmd As New MySqlCommand
    Dim conn As New MySqlConnection
    Dim da As New MySqlDataAdapter
    Dim ds As New DataSet
    Dim dstrans As New DataSet
    Dim connString As String
    Public TxFileNo As Integer
    Private tax1Name As String
    Private tax1Rate As Decimal
    Private tax2Name As String
    Private tax2Rate As Decimal
    Private taxOnTax As Boolean
    Private taxNo As String

    Public Property taxTax1Name As String
        Get
            Return tax1Name
        End Get
        Set(ByVal value As String)
            tax1Name = value
        End Set
    End Property
    Public Property taxTax1Rate As Decimal
        Get
            Return tax1Rate
        End Get
        Set(ByVal value As Decimal)
            tax1Rate = value
        End Set
    End Property

    Public Property taxTax2Name As String
        Get
            Return tax2Name
        End Get
        Set(ByVal value As String)
            tax2Name = value
        End Set
    End Property
    Public Property taxTax2Rate As Decimal
        Get
            Return tax2Rate
        End Get
        Set(ByVal value As Decimal)
            tax2Rate = value
        End Set
    End Property

    Public Property taxTaxOnTax As Boolean
        Get
            Return taxOnTax
        End Get
        Set(ByVal value As Boolean)
            taxOnTax = value
        End Set
    End Property

    Public Property taxTaxNo As String
        Get
            Return taxNo
        End Get
        Set(ByVal value As String)
            taxNo = value
        End Set
    End Property

    Public Sub New(ByVal myConnString As String)
        conn.ConnectionString = myConnString
        connString = myConnString
    End Sub

    Public Function GetDataSet() As DataSet
        Try
            With cmd
                .Connection = conn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "usp_SelectTaxs"
            End With
            da.SelectCommand = cmd
            da.Fill(ds)
            Return ds

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetTaxInfo() As ClsTax
        Try
            Dim clsT As New ClsTax(connString)
            Dim NullHelper As New ClsNullRowHelper
            ds = GetDataSet()
            Dim dt As DataTable = ds.Tables(0)
            For Each dr As DataRow In dt.Rows
                clsT.taxTax1Name = dr("Tax1Name").ToString
                clsT.taxTax2Name = dr("Tax2Name").ToString
                clsT.taxTax1Rate = NullHelper.Dec(dr, "Tax1Rate")
                clsT.taxTax2Rate = NullHelper.Dec(dr, "Tax2Rate")
                clsT.taxTaxOnTax = NullHelper.Bool(dr, "TaxOnTax")
                clsT.taxTaxNo = CStr(NullHelper.Int(dr, "TaxNo"))
            Next
            Return clsT

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
