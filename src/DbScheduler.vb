Imports System.Threading

''' <summary>
''' Logs every configured tag's current value and quality from TagDB into vtable once a minute.
''' </summary>
Public Module DbScheduler
    Private logTimer As Timer

    Public Sub Start()
        If logTimer IsNot Nothing Then Return
        logTimer = New Timer(Sub() LogOnce(), Nothing, TimeSpan.FromMinutes(1), TimeSpan.FromMinutes(1))
    End Sub

    ''' <summary>
    ''' One row per tag, all with the same v_time. A value that is not a number is logged as NULL.
    ''' </summary>
    Public Sub LogOnce()
        Try
            Dim v_sql As New Vsql()
            Dim logTime = DateTime.Now
            For Each row As DataRow In New TagSql().FetchAllTags().Rows
                Dim sysTag = row("sys_tag").ToString().Trim()
                Dim tag = TryCast(TagDB.GetTag(sysTag), TagValue)
                If tag Is Nothing Then Continue For
                Dim number As Double
                Dim value As Object = If(tag.Value IsNot Nothing AndAlso Double.TryParse(tag.Value.ToString(), number), CObj(number), Nothing)
                v_sql.Add(CLng(row("d_id")), CLng(row("p_id")), CLng(row("p_pt_id")), sysTag, value, tag.Quality, logTime)
            Next
        Catch ex As Exception
            Console.WriteLine("Error logging values: " & ex.Message)
        End Try
    End Sub
End Module
