Imports System.Configuration
Imports System.Data.Common

Namespace Cylaza.Mediware.CAS.Domain
    '=================================================================
    ' Module      : DataAccess
    ' Description : Opens the database named by a connection string of web.config through its
    '               ADO.NET provider, applies App_Data/DynForm.sql to a database with no tables,
    '               and runs commands whose values are parameters (@p0, @p1, ...)
    '-----------------------------------------------------------------
    Friend Module DataAccess
        ''' <summary>
        ''' The connection string used when a caller passes an empty name; Execute and NextCode
        ''' always use it.
        ''' </summary>
        Private Const DefaultConnection As String = "DynForm"

        Friend Function OpenConnection(ByVal name As String) As DbConnection
            Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(If(String.IsNullOrEmpty(name), DefaultConnection, name))
            Dim conn As DbConnection = DbProviderFactories.GetFactory(setting.ProviderName).CreateConnection()
            conn.ConnectionString = setting.ConnectionString
            conn.Open()
            Using cmd As DbCommand = conn.CreateCommand()
                cmd.CommandText = "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table'"
                ' Counts the tables in SQLite's catalog. Zero means a new database, so the
                ' DynForm.sql script runs on that first opening, and every later opening skips it.
                If CInt(cmd.ExecuteScalar()) = 0 Then
                    cmd.CommandText = IO.File.ReadAllText(IO.Path.Combine(Web.HttpRuntime.AppDomainAppPath, "App_Data", "DynForm.sql"))
                    cmd.ExecuteNonQuery()
                End If
            End Using
            ' The connection comes back open, and the caller owns it and must dispose of it, as
            ' Query and Execute do with Using.
            Return conn
        End Function

        Private Function NewCommand(ByVal conn As DbConnection, ByVal sql As String, ByVal values As Object()) As DbCommand
            Dim cmd As DbCommand = conn.CreateCommand()
            cmd.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                Dim param As DbParameter = cmd.CreateParameter()
                ' Names follow position: the first value binds to @p0 and the second to @p1, so
                ' the SQL must number its markers in argument order.
                param.ParameterName = "@p" & i
                ' Nothing becomes DBNull, so the column gets SQL NULL; AddGroup relies on this for
                ' a top group's parent.
                param.Value = If(values(i), DBNull.Value)
                cmd.Parameters.Add(param)
            Next
            Return cmd
        End Function

        Friend Function Query(ByVal connName As String, ByVal sql As String, ByVal ParamArray values As Object()) As DataTable
            Dim DT As New DataTable()
            Using conn As DbConnection = OpenConnection(connName), cmd As DbCommand = NewCommand(conn, sql, values), reader As DbDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    ' Every column is typed Object, so values keep the provider's types. Rows are
                    ' copied out before the reader and connection are disposed at End Using.
                    DT.Columns.Add(reader.GetName(i), GetType(Object))
                Next
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    DT.Rows.Add(row)
                End While
            End Using
            Return DT
        End Function

        Friend Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using conn As DbConnection = OpenConnection(""), cmd As DbCommand = NewCommand(conn, sql, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ' The next code of a table's key column: its highest number plus one, as four digits.
        Friend Function NextCode(ByVal table As String, ByVal column As String) As String
            ' The CAST makes MAX compare codes as numbers rather than text, and IFNULL turns an
            ' empty table's NULL into 0. Example: codes 0001 and 0009 give 9 + 1, written 0010,
            ' and an empty table gives 0001.
            Dim DT As DataTable = Query("", "SELECT IFNULL(MAX(CAST(" & column & " AS INTEGER)), 0) + 1 FROM " & table)
            ' Past 9999 the format only widens, so the code after 9999 is 10000.
            Return CLng(DT.Rows(0).Item(0)).ToString("0000")
        End Function
    End Module
End Namespace
