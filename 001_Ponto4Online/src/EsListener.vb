Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A TCP listener on LocalPort: DataArrival gives the text of each piece received, on the connection's thread.
''' </summary>
Friend Class EsListener

    ''' <summary>
    ''' Raised on each connection's own thread, possibly on several threads at once. Each event
    ''' holds one Read decoded as code page 1252, so one message may be split across events or share
    ''' one.
    ''' </summary>
    Public Event DataArrival(ESData As String)
    Public Property LocalPort As Integer

    Private servidor As TcpListener

    ''' <summary>
    ''' LocalPort must be set first. Accepting runs on a background thread, which does not keep the
    ''' process alive.
    ''' </summary>
    Public Sub Listen()
        servidor = New TcpListener(IPAddress.Any, LocalPort)
        servidor.Start()
        Dim thr As New Thread(AddressOf Aceitar) With {.IsBackground = True}
        thr.Start(servidor)
    End Sub

    ''' <summary>
    ''' Stopping the listener makes the pending accept throw, which ends Aceitar quietly.
    ''' Connections that are already open keep their threads.
    ''' </summary>
    Public Sub Close()
        If servidor IsNot Nothing Then servidor.Stop()
        servidor = Nothing
    End Sub

    Private Sub Aceitar(ouvinte As Object)
        Try
            While True
                Dim cliente As TcpClient = DirectCast(ouvinte, TcpListener).AcceptTcpClient()
                Dim thr As New Thread(AddressOf Receber) With {.IsBackground = True}
                thr.Start(cliente)
            End While
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Receber(conexao As Object)
        Using cliente As TcpClient = DirectCast(conexao, TcpClient)
            Try
                Dim buffer(1023) As Byte
                Dim lidos As Integer = cliente.GetStream.Read(buffer, 0, buffer.Length)
                ' A Read of 0 means the peer closed, which ends the loop and disposes the client.
                While lidos > 0
                    RaiseEvent DataArrival(System.Text.Encoding.GetEncoding(1252).GetString(buffer, 0, lidos))
                    lidos = cliente.GetStream.Read(buffer, 0, buffer.Length)
                End While
            Catch ex As Exception
                Log.GravaLog(ex)
            End Try
        End Using
    End Sub

End Class
