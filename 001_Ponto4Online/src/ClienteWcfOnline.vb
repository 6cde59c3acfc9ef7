Imports System.ServiceModel

''' <summary>
''' The client side of the on-line service: opens the duplex channel to Online and raises what the
''' service sends back as events.
''' </summary>
<CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class ClienteWcfOnline
    Implements IComunicacaoCallback

    Public Event Sincronizou()
    Public Event Mensagem(mensagem As String)
    Public Event FuncionarioNaoEncontrado(matricula As String)

    Private _fabrica As DuplexChannelFactory(Of IServidorComunicacao)

    ''' <summary>
    ''' Closes the previous channel and opens one to net.tcp://ip/. Without retorno, this object takes the service's calls.
    ''' </summary>
    Public Function CriarCanalComunicacaoOnline(ip As String, retorno As IComunicacaoCallback) As IServidorComunicacao
        FecharCanalComunicacaoOnline()

        Dim binding As New NetTcpBinding(SecurityMode.None) With {.SendTimeout = New TimeSpan(0, 30, 0), .ReceiveTimeout = .SendTimeout, .MaxBufferSize = .MaxBufferSize * 50, .MaxReceivedMessageSize = .MaxBufferSize, .ReaderQuotas = System.Xml.XmlDictionaryReaderQuotas.Max}
        _fabrica = New DuplexChannelFactory(Of IServidorComunicacao)(New InstanceContext(If(retorno, Me)), binding, New EndpointAddress("net.tcp://" & ip & "/"))
        Try
            Return _fabrica.CreateChannel()
        Catch ex As System.Net.Sockets.SocketException
            ' Mono connects here already; a service that does not answer is told as WCF tells it on the first call.
            Throw New EndpointNotFoundException(ex.Message, ex)
        End Try
    End Function

    Public Sub FecharCanalComunicacaoOnline()
        If _fabrica IsNot Nothing Then _fabrica.Abort()
        _fabrica = Nothing
    End Sub

    Private Sub RetornoSincronizou() Implements IComunicacaoCallback.Sincronizou
        RaiseEvent Sincronizou()
    End Sub

    Private Sub RetornoMensagem(mensagem As String) Implements IComunicacaoCallback.Mensagem
        RaiseEvent Mensagem(mensagem)
    End Sub

    Private Sub RetornoFuncionarioNaoEncontrado(matricula As String) Implements IComunicacaoCallback.FuncionarioNaoEncontrado
        RaiseEvent FuncionarioNaoEncontrado(matricula)
    End Sub

    Private Sub AcessoOnline(dadosAcesso As DadosAcessoOnline) Implements IComunicacaoCallback.AcessoOnline
    End Sub

    Private Sub Progresso(mensagem As String, atual As Integer, total As Integer) Implements IComunicacaoCallback.Progresso
    End Sub

    Private Sub LinhaDadosRetorno(celulas() As DadosCelula) Implements IComunicacaoCallback.LinhaDadosRetorno
    End Sub

    Private Sub FimComunicacao(resposta As RespostaComunicacao) Implements IComunicacaoCallback.FimComunicacao
    End Sub

End Class
