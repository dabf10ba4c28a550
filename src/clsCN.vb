''' <summary>
''' Opens SQL Server connections to the database in DBName, added as Initial Catalog to the "SQL"
''' connection string, and runs SQL on them. ExecSQL owns and disposes its own connection, while
''' GetDR reads on the caller's connection.
''' </summary>
Public Class clsCN
    '下一个连接打开的数据库
    Public Shared DBName As String

    Public Shared Function ConnSQL() As SqlClient.SqlConnection
        ' DBName must be set before the first call; modMain.Main sets it.
        Dim Conn As New SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("SQL").ConnectionString + ";Initial Catalog=" + DBName)
        Conn.Open()
        Return Conn
    End Function

    Public Shared Function GetDR(ByVal Sql As String, ByVal Conn As SqlClient.SqlConnection) As SqlClient.SqlDataReader
        Dim cmd As New SqlClient.SqlCommand(Sql, Conn)
        Return cmd.ExecuteReader()
    End Function

    Public Shared Function ExecSQL(ByVal Sql As String) As Boolean
        Try
            Using Conn As SqlClient.SqlConnection = ConnSQL()
                Dim cmd As New SqlClient.SqlCommand(Sql, Conn)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As SqlClient.SqlException
            ' Only a SqlException becomes False; any other exception propagates to the caller.
            Return False
        End Try
    End Function
End Class
