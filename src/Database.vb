Imports System.Configuration
Imports System.Data
Imports Npgsql

Namespace MinoLix.Web

    ''' <summary>
    ''' Runs SQL against the site's database (connection string "MinoLix"); the arguments are passed
    ''' as the parameters @p0, @p1, ... in order, Nothing as NULL.
    ''' </summary>
    Friend Module Database

        ''' <summary>
        ''' Every row is loaded into the DataTable before the reader and connection are closed, so
        ''' the table stays usable after return.
        ''' </summary>
        Public Function Query(sql As String, ParamArray args() As Object) As DataTable
            Using connection = Open(), reader = Command(connection, sql, args).ExecuteReader()
                Dim table As New DataTable
                table.Load(reader)
                Return table
            End Using
        End Function

        ''' <summary>
        ''' Returns the first column of the first row, or Nothing when the query yields no rows, and
        ''' callers replace that with a default such as 0 or -1.
        ''' </summary>
        Public Function Scalar(sql As String, ParamArray args() As Object) As Object
            Using connection = Open()
                Return Command(connection, sql, args).ExecuteScalar()
            End Using
        End Function

        Private Function Open() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("MinoLix").ConnectionString)
            connection.Open()
            Return connection
        End Function

        Private Function Command(connection As NpgsqlConnection, sql As String, args() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, connection)
            ' Argument i becomes parameter pi, so Query("... @p0 and @p1", "a", 5) binds p0 to "a"
            ' and p1 to 5.
            For i = 0 To args.Length - 1
                ' Nothing is replaced by DBNull.Value so the parameter reaches the database as
                ' NULL.
                cmd.Parameters.AddWithValue("p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

    End Module

End Namespace
