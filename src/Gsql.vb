' Maintains rows of gtable using parameterized SQL, with one DbAppConStg connection per call. Add
' returns the new g_id. Update and Delete report whether a row changed, and FetchAll and FetchById
' return a DataTable or DataRow. Errors are printed to the console and returned as 0, False, an
' empty table or Nothing instead of being thrown.
Imports System.Data.SqlClient
Public Class Gsql

    ' INSERT
    Public Function Add(g_name As String,
                        g_ip As String,
                        g_port As Integer,
                        g_reftime As Integer) As Integer

        Dim newId As Integer = -1
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()

                ' g_x, g_y and g_time take their column defaults (0, 0 and the current time).
                ' g_name and g_ip must each be new to the table, or the UNIQUE constraints reject
                ' the insert and Add returns 0.
                Dim sql As String = "INSERT INTO gtable (g_name, g_ip, g_port, g_reftime) VALUES (@name, @ip, @port, @reftime);" &
                                                            "SELECT SCOPE_IDENTITY();"

                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@name", g_name)
                    cmd.Parameters.AddWithValue("@ip", g_ip)
                    cmd.Parameters.AddWithValue("@port", g_port)
                    cmd.Parameters.AddWithValue("@reftime", g_reftime)
                    ' SCOPE_IDENTITY() comes back as a decimal and is converted to Integer. A g_id
                    ' above Integer.MaxValue throws here and is caught, giving 0.
                    newId = Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error adding record: " & ex.Message)
            newId = 0
        End Try

        Return newId
    End Function
    ''' <summary>
    ''' All four data columns are overwritten together. Using another row's g_name or g_ip violates
    ''' a UNIQUE constraint and returns False; an unknown g_id also returns False, but with no
    ''' error.
    ''' </summary>
    Public Function Update(g_id As Long, g_name As String, g_ip As String, g_port As Integer, g_reftime As Integer) As Boolean

        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "UPDATE gtable SET g_name=@name, g_ip=@ip, g_port=@port, g_reftime=@reftime WHERE g_id=@id"
                Using cmd As New SqlCommand(sql, conn)
                    ' SqlClient binds parameters by name, so adding @id before the others does not
                    ' change which placeholder gets which value.
                    cmd.Parameters.AddWithValue("@id", g_id)
                    cmd.Parameters.AddWithValue("@name", g_name)
                    cmd.Parameters.AddWithValue("@ip", g_ip)
                    cmd.Parameters.AddWithValue("@port", g_port)
                    cmd.Parameters.AddWithValue("@reftime", g_reftime)
                    Dim rowsAffected As Integer = cmd.ExecuteNonQuery()
                    If rowsAffected > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error updating record: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rows in dtable that reference this g_id block the delete through FK_dtable_gtable. The error
    ''' is caught and reported as False, the same result as an id that matches nothing.
    ''' </summary>
    Public Function Delete(g_id As Long) As Boolean
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "DELETE FROM gtable WHERE g_id=@id"
                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@id", g_id)
                    Dim rowsAffected As Integer = cmd.ExecuteNonQuery()
                    If rowsAffected > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error deleting record: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rows come back ordered by g_id. On an error the caller still receives a DataTable rather
    ''' than an exception.
    ''' </summary>
    Public Function FetchAll() As DataTable
        Dim result As New DataTable()
        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "SELECT * FROM gtable ORDER BY g_id"
                Using adapter As New SqlDataAdapter(sql, conn)
                    adapter.Fill(result)
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error fetching records: " & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' g_id is the primary key, so the filled table holds zero or one row. Nothing means either not
    ''' found or failed, and only the console output tells the two apart.
    ''' </summary>
    Public Function FetchById(g_id As Long) As DataRow
        Dim result As New DataTable()

        Try

            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "SELECT * FROM gtable WHERE g_id=@id"
                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@id", g_id)

                    ' Fill runs on the connection opened above and leaves it open, so disposing
                    ' conn still closes it.
                    Using adapter As New SqlDataAdapter(cmd)
                        adapter.Fill(result)

                    End Using
                End Using
            End Using

            If result.Rows.Count > 0 Then
                Return result.Rows(0)
            End If
        Catch ex As Exception
            Console.WriteLine("Error fetching record: " & ex.Message)
        End Try

        Return Nothing
    End Function

End Class
