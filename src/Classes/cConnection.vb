' Connection to the database named in web.config
Public Class cConnection
    Implements IDisposable

    ''' <summary>
    ''' All methods below except OpenDataReader use this connection. The constructor opens it and
    ''' Dispose closes it.
    ''' </summary>
    Public Conn As SqlConnection
    Private TempReader As SqlDataReader

    Public Shared ReadOnly Property ConnectionString() As String
        Get
            Return System.Configuration.ConfigurationManager.ConnectionStrings("Travel_System_Centralized").ConnectionString
        End Get
    End Property

    Public Sub New()
        ' The connection opens at once, so a bad connection string or an unreachable server fails
        ' in the constructor.
        Conn = New SqlConnection(ConnectionString)
        Conn.Open()
    End Sub

    ' Command with its values as parameters (@name for each key)
    Public Shared Function GetCommand(ByVal sql As String, ByVal params As OrderedDictionary, ByVal connection As SqlConnection) As SqlCommand
        Dim cmd As New SqlCommand(sql, connection)
        If params IsNot Nothing Then
            For Each p As DictionaryEntry In params
                ' Each key becomes a parameter named @ plus the key, for example UserName gives
                ' @UserName, and it must match a placeholder in the SQL. Nothing is sent as
                ' DBNull.Value, so it reaches the server as NULL.
                cmd.Parameters.AddWithValue("@" & p.Key, If(p.Value, DBNull.Value))
            Next
        End If
        Return cmd
    End Function

    ' Reader on a connection of its own, closed with the reader
    Public Shared Function OpenDataReader(ByVal sql As String, ByVal params As OrderedDictionary) As SqlDataReader
        Dim connection As New SqlConnection(ConnectionString)
        connection.Open()
        ' CloseConnection ties the new connection to the reader, so the caller must close the
        ' reader to release the connection.
        Return GetCommand(sql, params, connection).ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Function GetDataReader(ByVal sql As String, Optional ByVal params As OrderedDictionary = Nothing) As SqlDataReader
        Return GetCommand(sql, params, Conn).ExecuteReader()
    End Function

    ' One temporary reader at a time
    Public Function GetTempDataReader(ByVal sql As String, Optional ByVal params As OrderedDictionary = Nothing) As SqlDataReader
        ' The previous temporary reader is closed first because a SqlConnection without multiple
        ' active result sets allows only one open reader at a time.
        CloseTempDataReader()
        TempReader = GetDataReader(sql, params)
        Return TempReader
    End Function

    Public Sub CloseTempDataReader()
        If TempReader IsNot Nothing Then
            TempReader.Close()
            TempReader = Nothing
        End If
    End Sub

    Public Function Execute(ByVal sql As String, ByVal params As OrderedDictionary) As Integer
        Return GetCommand(sql, params, Conn).ExecuteNonQuery()
    End Function

    Public Function ExecuteScalar(ByVal sql As String, ByVal params As OrderedDictionary) As Object
        Return GetCommand(sql, params, Conn).ExecuteScalar()
    End Function

    ' Current row of a reader by column name
    Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
        Dim row As New OrderedDictionary
        For i As Integer = 0 To dr.FieldCount - 1
            ' If a column name is repeated in the result, the later column's value wins. NULL
            ' columns come through as DBNull.
            row(dr.GetName(i)) = dr.GetValue(i)
        Next
        Return row
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseTempDataReader()
        Conn.Close()
    End Sub
End Class
