Imports System.Data.SqlClient

''' <summary>
''' Forgets a database whose data file is gone, so DatabaseManager can create it afresh.
''' </summary>
Public Class DatabaseDrop

    ''' <summary>
    ''' Returns True when DbName was registered and is now detached; False when it was not
    ''' registered or on error.
    ''' </summary>
    Public Function DetachDatabaseIfExists() As Boolean
        Try
            ' Pooled connections still name the old database, so they are dropped first.
            SqlConnection.ClearAllPools()
            Using connMaster As New SqlConnection(DbMasConStg)
                connMaster.Open()
                Using cmd As New SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = @n", connMaster)
                    cmd.Parameters.AddWithValue("@n", DbName)
                    If Convert.ToInt32(cmd.ExecuteScalar()) = 0 Then Return False
                End Using
                Using cmd As New SqlCommand("EXEC sp_detach_db @dbname = @n", connMaster)
                    cmd.Parameters.AddWithValue("@n", DbName)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            Console.WriteLine("Error detaching database: " & ex.Message)
            Return False
        End Try
    End Function
End Class
