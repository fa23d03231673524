Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    'Plain ADO.NET on the PostgreSQL database named by the connection string EMR of web.config'
    Friend Module DataAccess

        ''' <summary>
        ''' The connection is open on return, and the caller owns it and must dispose it.
        ''' </summary>
        Function OpenConnection() As NpgsqlConnection
            Dim con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString)
            con.Open()
            Return con
        End Function

        'Parameters come as name, value pairs; Nothing is sent as NULL'
        Function NewCommand(ByVal con As NpgsqlConnection, ByVal tran As NpgsqlTransaction, ByVal strSql As String, ByVal params() As Object) As NpgsqlCommand
            ' tran may be Nothing for a command outside any transaction.
            Dim cmd As New NpgsqlCommand(strSql, con, tran)
            ' Even entries are names and odd ones values: ("opnkey", 5, "ptno", "T1") gives
            ' @opnkey = 5 and @ptno = 'T1'.
            For i As Integer = 0 To params.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(params(i)), If(params(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Runs on the caller's open connection and transaction, as the save's lookup needs.
        ''' </summary>
        Function Fill(ByVal con As NpgsqlConnection, ByVal tran As NpgsqlTransaction, ByVal strSql As String, ByVal ParamArray params() As Object) As DataTable
            Dim dt As New DataTable
            Using cmd As NpgsqlCommand = NewCommand(con, tran, strSql, params), da As New NpgsqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' The connection is closed on return, but the filled DataTable stays usable.
        ''' </summary>
        Function Fill(ByVal strSql As String, ByVal ParamArray params() As Object) As DataTable
            Using con As NpgsqlConnection = OpenConnection()
                Return Fill(con, Nothing, strSql, params)
            End Using
        End Function

        ''' <summary>
        ''' Returns the first column of the first row, as with the RETURNING key, or Nothing when
        ''' there is no row.
        ''' </summary>
        Function Execute(ByVal con As NpgsqlConnection, ByVal tran As NpgsqlTransaction, ByVal strSql As String, ByVal ParamArray params() As Object) As Object
            Using cmd As NpgsqlCommand = NewCommand(con, tran, strSql, params)
                Return cmd.ExecuteScalar()
            End Using
        End Function

    End Module

End Namespace
