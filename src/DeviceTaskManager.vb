Imports System.Threading

''' <summary>
''' One background polling loop per gateway. Every g_reftime seconds the loop reads each
''' parameter of each station on the gateway through a ModbusReader and files value * p_m + p_c
''' in TagDB under d_name.p_key, marking the tag BAD when the read fails. Station and gateway
''' statuses (CONNECTED, READING, DISCONNECTED) go to DeviceDB and GatewayDB. A loop whose gateway
''' row is gone when it reconnects ends.
''' </summary>
Public Module DeviceTaskManager
    Private ReadOnly pollers As New Dictionary(Of Integer, GatewayPoller)()
    Private ReadOnly lockObj As New Object()

    ''' <summary>
    ''' Starts the gateway's loop; a loop already running is asked to reconnect instead.
    ''' </summary>
    Public Sub StartDeviceTask(g_id As Integer)
        SyncLock lockObj
            If pollers.ContainsKey(g_id) Then
                pollers(g_id).Request(reconnect:=True)
                Return
            End If
            Dim poller As New GatewayPoller(g_id)
            pollers(g_id) = poller
            poller.Start()
        End SyncLock
    End Sub

    ''' <summary>
    ''' The gateway's row is read again (name, address, port, refresh time) and the connection
    ''' made anew.
    ''' </summary>
    Public Sub RequestReconnect(g_id As Integer)
        SyncLock lockObj
            If pollers.ContainsKey(g_id) Then pollers(g_id).Request(reconnect:=True)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The gateway's stations and parameters are read again before the next poll.
    ''' </summary>
    Public Sub RequestRefresh(g_id As Integer)
        SyncLock lockObj
            If pollers.ContainsKey(g_id) Then pollers(g_id).Request(reconnect:=False)
        End SyncLock
    End Sub

    Private Class GatewayPoller
        Private ReadOnly g_id As Integer
        Private ReadOnly wake As New AutoResetEvent(False)
        Private reconnectRequested As Boolean = True
        Private refreshRequested As Boolean = True
        Private stopped As Boolean
        Private gatewayName As String
        Private refreshSeconds As Integer = 5
        Private tags As New DataTable()
        Private ReadOnly reader As New ModbusReader()

        Public Sub New(gatewayId As Integer)
            g_id = gatewayId
        End Sub

        Public Sub Start()
            Dim t As New Thread(AddressOf Run) With {.IsBackground = True, .Name = $"Gateway {g_id}"}
            t.Start()
        End Sub

        Public Sub Request(reconnect As Boolean)
            If reconnect Then reconnectRequested = True
            refreshRequested = True
            wake.Set()
        End Sub

        Private Sub Run()
            Do
                Try
                    PollOnce()
                Catch ex As Exception
                    Console.WriteLine($"Gateway {g_id} poll error: {ex.Message}")
                End Try
                If stopped Then Return
                wake.WaitOne(TimeSpan.FromSeconds(Math.Max(refreshSeconds, 1)))
            Loop
        End Sub

        Private Sub PollOnce()
            If reconnectRequested Then
                reconnectRequested = False
                Dim row = New Gsql().FetchById(g_id)
                If row Is Nothing Then
                    ' The gateway was deleted: the loop ends and a new gateway may take its id.
                    stopped = True
                    reader.Disconnect()
                    SyncLock lockObj
                        pollers.Remove(g_id)
                    End SyncLock
                    Return
                End If
                gatewayName = row("g_name").ToString().Trim()
                reader.ipAddress = row("g_ip").ToString().Trim()
                reader.port = CInt(row("g_port"))
                refreshSeconds = CInt(row("g_reftime"))
                reader.Disconnect()
            End If
            If refreshRequested Then
                refreshRequested = False
                tags = New TagSql().FetchGatewayTags(g_id)
                For Each row As DataRow In tags.Rows
                    TagDB.CreateTag(row("sys_tag").ToString().Trim(), 0)
                    DeviceDB.CreateDevice(row("d_name").ToString().Trim(), CInt(row("d_id")), "Initializing")
                Next
            End If

            Dim stations = tags.AsEnumerable().GroupBy(Function(r) r("d_name").ToString().Trim())
            If Not reader.isConnected() AndAlso Not reader.Connect() Then
                GatewayDB.SetGate(gatewayName, "DISCONNECTED", "BAD")
                For Each station In stations
                    DeviceDB.SetDevice(station.Key, "DISCONNECTED", "BAD")
                    For Each row In station
                        TagDB.SetTagQuality(row("sys_tag").ToString().Trim(), "BAD")
                    Next
                Next
                Return
            End If

            GatewayDB.SetGate(gatewayName, "READING")
            For Each station In stations
                DeviceDB.SetDevice(station.Key, "READING")
                Dim allGood As Boolean = True
                For Each row In station
                    Dim sysTag = row("sys_tag").ToString().Trim()
                    ' An address beyond Modbus' 0 to 65535 is read as a failed read.
                    Dim address = CInt(row("p_add"))
                    Dim value = If(address > UShort.MaxValue, Nothing, reader.ReadRegisters(CInt(row("p_mr_t")), CByte(row("d_add")), CUShort(address), row("p_type").ToString().Trim()))
                    If value Is Nothing Then
                        allGood = False
                        TagDB.SetTagQuality(sysTag, "BAD")
                    Else
                        TagDB.SetTag(sysTag, CDbl(value) * CDbl(row("p_m")) + CDbl(row("p_c")), "GOOD")
                    End If
                Next
                DeviceDB.SetDevice(station.Key, If(allGood, "CONNECTED", "DISCONNECTED"), If(allGood, "GOOD", "BAD"))
            Next

            ' A lost link shows only as failed reads, so the next poll connects again.
            If reader.isConnected() Then
                GatewayDB.SetGate(gatewayName, "CONNECTED")
            Else
                GatewayDB.SetGate(gatewayName, "DISCONNECTED", "BAD")
                reader.Disconnect()
            End If
        End Sub
    End Class
End Module
