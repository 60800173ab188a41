Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A local SMTP listener for the tests: it accepts every message and keeps its raw text.
''' </summary>
Public Class SmtpListener
    Implements IDisposable
    ''' <summary>
    ''' Port 0 lets the operating system choose a free loopback port; Port reads the one actually
    ''' bound.
    ''' </summary>
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' The serving thread adds messages under a lock on this list.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub New()
        listener.Start()
        ' A background thread does not keep the test process alive after the tests end.
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>
    ''' Points the program's mail settings at this listener.
    ''' </summary>
    Public Sub UseForMail()
        AppSettingsManager.SetValue("SMTP_server", "127.0.0.1")
        AppSettingsManager.SetValue("SMTP_port", Port.ToString())
        AppSettingsManager.SetValue("SMTP_email", "station@example.com")
        AppSettingsManager.SetValue("SMTP_enb_ssl", "false")
    End Sub

    Private Sub Serve()
        Try
            Do
                ' Connections are handled one at a time. Each opens with the 220 greeting that a
                ' mail client waits for.
                Using client = listener.AcceptTcpClient(), stream = client.GetStream(),
                      reader As New IO.StreamReader(stream), writer As New IO.StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                    writer.WriteLine("220 localhost ready")
                    Do
                        Dim line = reader.ReadLine()
                        If line Is Nothing Then Exit Do
                        ' Only the first word of each command matters. Every command other than
                        ' DATA and QUIT gets "250 ok", so senders and recipients are accepted
                        ' without checks.
                        Dim verb = line.Split(" "c)(0).ToUpperInvariant()
                        If verb = "DATA" Then
                            writer.WriteLine("354 go on")
                            Dim text As New Text.StringBuilder()
                            Do
                                Dim dataLine = reader.ReadLine()
                                ' A line holding only "." ends the message body. The stored text
                                ' is everything before it, headers included, which the tests
                                ' search.
                                If dataLine = "." Then Exit Do
                                text.AppendLine(dataLine)
                            Loop
                            SyncLock Messages
                                Messages.Add(text.ToString())
                            End SyncLock
                            writer.WriteLine("250 queued")
                        ElseIf verb = "QUIT" Then
                            writer.WriteLine("221 bye")
                            Exit Do
                        Else
                            writer.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener releases the port and ends the serving loop.
        listener.Stop()
    End Sub
End Class
