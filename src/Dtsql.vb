' Inserts, updates, deletes and reads rows of dttable using parameterized SQL, with each method
' opening and closing its own DbAppConStg connection. No method throws. Failures are written to
' the console and returned as 0, False, an empty table or Nothing.
Imports System.Data.SqlClient
Public Class Dtsql

    Public Function Add(dt_name As String) As Integer
        Dim newId As Integer = -1
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                ' INSERT and SCOPE_IDENTITY() run in one batch, so the id returned is the one this
                ' insert generated, not one from another session.
                Dim sql As String = "INSERT INTO dttable (dt_name) VALUES (@name);" &
                                   "SELECT SCOPE_IDENTITY();"

                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@name", dt_name)
                    ' SCOPE_IDENTITY() returns a decimal, which is converted to Integer. An id
                    ' beyond the Integer range throws here and is caught below.
                    newId = Convert.ToInt32(cmd.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            Console.WriteLine("Error adding record: " & ex.Message)
            ' Any failure yields 0, so callers can treat a value below 1 as "no row added".
            newId = 0
        End Try
        Return newId
    End Function
    ''' <summary>
    ''' Returns True only when a row with dt_id exists and was changed. An unknown id returns False
    ''' without an exception, and so does an error.
    ''' </summary>
    Public Function Update(dt_id As Long, dt_name As String) As Boolean
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "UPDATE dttable SET dt_name=@name WHERE dt_id=@id"

                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@id", dt_id)
                    cmd.Parameters.AddWithValue("@name", dt_name)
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
    ''' dtable and ptable reference dt_id through foreign keys. Deleting a row that is still
    ''' referenced raises an error, which is caught and returned as False.
    ''' </summary>
    Public Function Delete(dt_id As Long) As Boolean
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "DELETE FROM dttable WHERE dt_id=@id"

                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@id", dt_id)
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
    ''' Rows come back ordered by dt_id. On an error the caller still receives a DataTable, with no
    ''' rows if the query never ran.
    ''' </summary>
    Public Function FetchAll() As DataTable
        Dim result As New DataTable()
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "SELECT * FROM dttable ORDER BY dt_id"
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
    ''' dt_id is the primary key, so at most one row is filled. Nothing is returned both for an
    ''' unknown id and after an error.
    ''' </summary>
    Public Function FetchById(dt_id As Long) As DataRow
        Dim result As New DataTable()
        Try
            Using conn As New SqlConnection(DbAppConStg)
                conn.Open()
                Dim sql As String = "SELECT * FROM dttable WHERE dt_id=@id"
                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@id", dt_id)
                    Using adapter As New SqlDataAdapter(cmd)
                        ' Fill uses the connection opened above and leaves it open, so the
                        ' enclosing Using block is what closes it.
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
