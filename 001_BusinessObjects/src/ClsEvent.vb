Imports DataLayer
Imports MySql.Data.MySqlClient
''' <summary>
''' Writes event rows to tblevents. A caller either passes every field to Insert at once, or builds
''' the instance with the eight-field constructor and later writes the held fields with InsertFlag.
''' </summary>
Public Class ClsEvent
    Dim da As DataAccess
    Dim connString As String
    ''' <summary>
    ''' These held fields are set only by the long constructor; with the one-argument constructor
    ''' they stay Nothing and InsertFlag writes them that way.
    ''' </summary>
    Private appCode As String
    Private moduleCode As String
    Private eventType As String
    Private eventSource As String
    Private message As String
    Private computerName As String
    Private exceptionText As String

    Public Sub New(ByVal myConnString As String)
        da = New DataAccess(myConnString)
        connString = myConnString
    End Sub

    ''' <summary>
    ''' Holds an event, to be written later by InsertFlag.
    ''' </summary>
    Public Sub New(ByVal myConnString As String, ByVal appCode As String, ByVal moduleCode As String, ByVal eventType As String,
                   ByVal eventSource As String, ByVal message As String, ByVal computerName As String, ByVal exceptionText As String)
        ' Chaining to the short constructor first creates the DataAccess that Insert needs.
        Me.New(myConnString)
        Me.appCode = appCode
        Me.moduleCode = moduleCode
        Me.eventType = eventType
        Me.eventSource = eventSource
        Me.message = message
        Me.computerName = computerName
        Me.exceptionText = exceptionText
    End Sub

    Public Sub Insert(ByVal appCode As String, ByVal moduleCode As String, ByVal eventType As String, ByVal eventSource As String,
                      ByVal message As String, ByVal computerName As String, ByVal exceptionText As String,
                      ByVal flagged As Integer, ByVal onlineID As Integer)
        Try
            ' Names and values pair by position, so both arrays must keep the same order;
            ' ClsOrders.InsertText and Parameters turn each name into an @-parameter of the same
            ' name.
            Dim columns() As String = {"AppCode", "ModuleCode", "EventType", "EventSource", "Message", "ComputerName", "ExceptionText", "Flagged", "OnlineID"}
            Dim columnValues() As Object = {appCode, moduleCode, eventType, eventSource, message, computerName, exceptionText, flagged, onlineID}
            ' This runs as one statement on its own connection, outside any transaction, and the
            ' scalar result is discarded.
            da.PerformCommand(ClsOrders.InsertText("tblevents", columns), CommandType.Text, ClsOrders.Parameters(columns, columnValues))
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the held event, flagged with the online order's id.
    ''' </summary>
    Public Sub InsertFlag(ByVal onlineID As Integer)
        ' Flagged is always written as 1 here, and onlineID ties the event to the online order.
        Insert(appCode, moduleCode, eventType, eventSource, message, computerName, exceptionText, 1, onlineID)
    End Sub

End Class
