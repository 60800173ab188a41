Imports System.Data.SqlClient
Imports System.IO
Public Class DatabaseManager

    Public Sub New()
        Try

            If Not Directory.Exists(Dbfolder) Then Directory.CreateDirectory(Dbfolder)
            ' A missing file means any database still registered under that name must be detached
            ' before a fresh one is created. Any exception here is written to the console.
            If Not File.Exists(DbFileNameLoc) Then
                Dim drop = New DatabaseDrop()
                drop.DetachDatabaseIfExists()
                Dim create = New CreateTable()
                If create.EnsureAllTables(False) Then Console.WriteLine("All tables created !") Else Console.WriteLine("One or more tables failed to create.")
            Else

                Dim create = New CreateTable()
                If create.EnsureAllTables(True) Then Console.WriteLine("All tables created !") Else Console.WriteLine("One or more tables failed to create.")
            End If
        Catch ex As Exception
            Console.WriteLine("Database setup failed: " & ex.Message)
        End Try

    End Sub

End Class
