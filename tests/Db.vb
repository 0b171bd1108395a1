Imports DataLayer
Imports MySql.Data.MySqlClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The test databases: redtail and elronix_click2order on this machine, as .ci/run loads them.
''' </summary>
Module Db
    Public Const PosConnString As String = "Server=127.0.0.1;Port=3306;Uid=root;Pwd=<password>;Database=redtail;Convert Zero Datetime=True"

    ''' <summary>Runs sql with its values bound to @p0, @p1, ... and returns the first column of the first row.</summary>
    Public Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Dim p(values.Length - 1) As MySqlParameter
        For i As Integer = 0 To values.Length - 1
            p(i) = New MySqlParameter("@p" & i, values(i))
        Next
        Return New DataAccess(PosConnString).PerformCommand(sql, CommandType.Text, p)
    End Function

    Public Sub Reset()
        Scalar("DELETE FROM tblorders; DELETE FROM tblorderdetails; DELETE FROM tblevents; DELETE FROM tbltax; DELETE FROM tblwoocom;
                DELETE FROM tblrmgcs; DELETE FROM elronix_click2order.orders; INSERT INTO tbltax VALUES (@p0, @p1, @p2, 0, 0, 1)", "HST", "GST", 0.13D)
    End Sub

    Public Function DataFile(ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name))
    End Function
End Module
