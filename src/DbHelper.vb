Imports System.Data.SqlClient

''' <summary>
''' The Gsql/Dtsql pattern shared by the data classes written after them: one connection per call
''' on DbAppConStg, parameters given as name and value pairs through AddWithValue, and errors
''' written to the console and turned into the pattern's failure value.
''' </summary>
Friend Module DbHelper

    Private Function NewCommand(conn As SqlConnection, sql As String, parameters As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, conn)
        For i = 0 To parameters.Length - 2 Step 2
            cmd.Parameters.AddWithValue(CStr(parameters(i)), If(parameters(i + 1), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Runs an INSERT followed by SELECT SCOPE_IDENTITY(); the new id, or 0 on any failure.
    ''' </summary>
    Public Function InsertReturningId(sql As String, ParamArray parameters As Object()) As Integer
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Using cmd = NewCommand(conn, sql & ";SELECT SCOPE_IDENTITY();", parameters)
                    Return Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error adding record: " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Rows affected, or -1 on error.
    ''' </summary>
    Public Function Execute(sql As String, ParamArray parameters As Object()) As Integer
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Using cmd = NewCommand(conn, sql, parameters)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error updating record: " & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' On error the table comes back empty rather than Nothing.
    ''' </summary>
    Public Function FetchTable(sql As String, ParamArray parameters As Object()) As DataTable
        Dim result As New DataTable()
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Using cmd = NewCommand(conn, sql, parameters)
                    Using adapter As New SqlDataAdapter(cmd)
                        adapter.Fill(result)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error fetching records: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The first row, or Nothing for no row or an error.
    ''' </summary>
    Public Function FetchRow(sql As String, ParamArray parameters As Object()) As DataRow
        Dim result = FetchTable(sql, parameters)
        If result.Rows.Count > 0 Then Return result.Rows(0)
        Return Nothing
    End Function
End Module
