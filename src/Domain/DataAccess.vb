Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Runs the BLL classes' SQL on the database that the connection string CareDesk names.
    ''' </summary>
    Friend Module DataAccess

        Friend Function NewConnection() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CareDesk").ConnectionString)
            conn.Open()
            Return conn
        End Function

        ''' <summary>A parameter whose value may be Nothing, sent as null.</summary>
        Friend Function Param(ByVal name As String, ByVal value As Object) As NpgsqlParameter
            Return New NpgsqlParameter(name, If(value, DBNull.Value))
        End Function

        Friend Function GetTable(ByVal sql As String, ParamArray ByVal parameters() As NpgsqlParameter) As DataTable
            Dim dt As New DataTable
            Using conn As NpgsqlConnection = NewConnection(), adapter As New NpgsqlDataAdapter(sql, conn)
                adapter.SelectCommand.Parameters.AddRange(parameters)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>The first column of the first row, or Nothing when there is no row.</summary>
        Friend Function GetValue(ByVal sql As String, ParamArray ByVal parameters() As NpgsqlParameter) As Object
            Using conn As NpgsqlConnection = NewConnection(), cmd As New NpgsqlCommand(sql, conn)
                cmd.Parameters.AddRange(parameters)
                Return cmd.ExecuteScalar()
            End Using
        End Function

    End Module

End Namespace
