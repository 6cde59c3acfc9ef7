' Stand-in for the Inner terminals' library, wrapped by the service. Each Inner is a device folder keyed by its
' code: when started, the punches in registros.txt (dd/MM/yyyy HH:mm;badge;E|S) are collected and the file
' emptied; then each line added to entrada.txt (badge[;E|S|G[;function]]) is a swipe, and the answer goes to
' resposta.txt (message;L|N;E|S).
Imports System.IO
Imports System.Threading

''' <summary>
''' Each code passed to InsereInner gets its own Dispositivo folder, and the connection type and
''' port are ignored. Iniciar raises the state events in order for each one, reports and deletes its
''' stored punches, then listens to its folder. It then blocks the calling thread until Parar, after
''' which every device is stopped.
''' </summary>
Friend Class Inner

    Public Enum TipoComunicacao
        Serial
        TCP_IP
    End Enum

    Public Enum TipoRegistroOnline
        Entrada
        Saida
        Giro
    End Enum

    Public Enum EstadoOnline
        Conectar
        ConfigurarOff
        ColetarOff
        ConfigurarOn
        ConfigurarReconectar
    End Enum

    Public Structure sRegistro
        Dim data As Date
        Dim hora As String
        Dim cracha As String
        Dim saida As Boolean
    End Structure

    Public Event RegistrosOff(Codigo As String, Registros As List(Of sRegistro))
    Public Event RegistroOn(Codigo As String, Cracha As String, Tipo As TipoRegistroOnline, Master As Boolean, Funcao As Byte, Teclado As Boolean)
    Public Event MudouEstado(Codigo As String, Estado As EstadoOnline)

    Private inners As New Dictionary(Of String, Dispositivo)
    Private parado As New ManualResetEvent(False)

    Public ReadOnly Property TotalInners As Integer
        Get
            Return inners.Count
        End Get
    End Property

    Public Sub InsereInner(codigo As String, tipo As TipoComunicacao, porta As Integer)
        inners(codigo) = New Dispositivo(codigo)
    End Sub

    ''' <summary>
    ''' Runs the Inners until Parar.
    ''' </summary>
    Public Sub Iniciar()
        For Each item As KeyValuePair(Of String, Dispositivo) In inners
            Dim codigo As String = item.Key
            RaiseEvent MudouEstado(codigo, EstadoOnline.Conectar)
            RaiseEvent MudouEstado(codigo, EstadoOnline.ConfigurarOff)
            RaiseEvent MudouEstado(codigo, EstadoOnline.ColetarOff)
            Dim registros As List(Of sRegistro) = RegistrosGuardados(item.Value)
            If registros.Count > 0 Then RaiseEvent RegistrosOff(codigo, registros)
            RaiseEvent MudouEstado(codigo, EstadoOnline.ConfigurarOn)
            item.Value.Iniciar(Sub(linha) Passou(codigo, linha))
        Next
        parado.WaitOne()
        For Each d As Dispositivo In inners.Values
            d.Parar()
        Next
    End Sub

    Public Sub Parar()
        parado.Set()
    End Sub

    Public Sub Responder(codigo As String, mensagem As String, saida As Boolean, negado As Boolean, comFuncao As Boolean)
        inners(codigo).Responde(mensagem & ";" & If(negado, "N", "L") & ";" & If(saida, "S", "E"))
    End Sub

    Private Function RegistrosGuardados(d As Dispositivo) As List(Of sRegistro)
        Dim registros As New List(Of sRegistro)
        If Not File.Exists(d.Arquivo("registros.txt")) Then Return registros
        For Each linha As String In File.ReadAllLines(d.Arquivo("registros.txt"))
            Dim campos() As String = linha.Split(";"c)
            If campos.Length < 2 Then Continue For
            Dim dataHora As Date = Date.ParseExact(campos(0), "dd/MM/yyyy HH:mm", Nothing)
            registros.Add(New sRegistro With {.data = dataHora.Date, .hora = dataHora.ToString("HH:mm"), .cracha = campos(1), .saida = campos.Length > 2 AndAlso campos(2) = "S"})
        Next
        File.Delete(d.Arquivo("registros.txt"))
        Return registros
    End Function

    Private Sub Passou(codigo As String, linha As String)
        Dim campos() As String = linha.Split(";"c)
        Dim tipo As TipoRegistroOnline = TipoRegistroOnline.Entrada
        If campos.Length > 1 AndAlso campos(1) = "S" Then tipo = TipoRegistroOnline.Saida
        If campos.Length > 1 AndAlso campos(1) = "G" Then tipo = TipoRegistroOnline.Giro
        Dim funcao As Byte = 255
        If campos.Length > 2 AndAlso campos(2) <> "" Then funcao = Byte.Parse(campos(2))
        RaiseEvent RegistroOn(codigo, campos(0), tipo, False, funcao, False)
    End Sub

End Class
