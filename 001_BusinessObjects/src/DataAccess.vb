Imports MySql.Data.MySqlClient

Namespace Global.DataLayer

    ''' <summary>
    ''' Each call opens its own MySqlConnection from the stored string and closes it through Using,
    ''' so no connection outlives a call.
    ''' </summary>
    Public Class DataAccess
        Dim connString As String

        Public Sub New(ByVal myConnString As String)
            connString = myConnString
        End Sub

        ''' <summary>
        ''' Opens a connection and closes it straight away, so a bad connection string or an
        ''' unreachable server shows up as the exception from Open.
        ''' </summary>
        Public Sub TestConnection()
            Using conn As New MySqlConnection(connString)
                conn.Open()
            End Using
        End Sub

        ''' <summary>
        ''' Returns the first column of the first row, or Nothing when the command returns no rows;
        ''' callers that insert or update ignore the result.
        ''' </summary>
        Public Function PerformCommand(ByVal commandText As String, ByVal commandType As CommandType, ByVal parameters As Array) As Object
            Using conn As New MySqlConnection(connString)
                conn.Open()
                Return NewCommand(conn, Nothing, commandText, commandType, parameters).ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' The first command and then each commandTexts(i), with commandTypes(i) and
        ''' parametersList(i), run on one connection and one transaction. The three arrays must be
        ''' the same length, and Commit happens only after every command has succeeded.
        ''' </summary>
        Public Sub PerformCommandTrans(ByVal commandText As String, ByVal commandType As CommandType, ByVal parameters As Array,
                                       ByVal commandTexts() As String, ByVal commandTypes() As CommandType, ByVal parametersList() As Array)
            Using conn As New MySqlConnection(connString)
                conn.Open()
                Dim trans As MySqlTransaction = conn.BeginTransaction()
                Try
                    NewCommand(conn, trans, commandText, commandType, parameters).ExecuteNonQuery()
                    For i As Integer = 0 To commandTexts.Length - 1
                        NewCommand(conn, trans, commandTexts(i), commandTypes(i), parametersList(i)).ExecuteNonQuery()
                    Next
                    trans.Commit()
                Catch ex As Exception
                    ' Rollback undoes every command run so far, and the bare Throw passes the
                    ' original exception on with its stack intact.
                    trans.Rollback()
                    Throw
                End Try
            End Using
        End Sub

        Private Function NewCommand(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal commandText As String,
                                    ByVal commandType As CommandType, ByVal parameters As Array) As MySqlCommand
            Dim cmd As New MySqlCommand(commandText, conn, trans)
            cmd.CommandType = commandType
            ' Nothing means the command has no parameters; every element must be a MySqlParameter,
            ' or the For Each cast throws InvalidCastException.
            If parameters IsNot Nothing Then
                For Each p As MySqlParameter In parameters
                    cmd.Parameters.Add(p)
                Next
            End If
            Return cmd
        End Function

    End Class

End Namespace
