' Part of the device stand-ins compiled into the service (Inner, HenryPrismaPrimmeOnline, BiometriaSecullum):
' a device's memory is the folder <DISPOSITIVOS>\<key>\ (DISPOSITIVOS unset: "dispositivos" beside the running
' executable). While started, an on-line device takes each line added to entrada.txt there and writes the
' program's answer to resposta.txt beside it. A device whose folder does not exist is not there: it connects
' when the folder appears.
Imports System.IO
Imports System.Text
Imports System.Threading

Friend Class Dispositivo

    Public ReadOnly Pasta As String
    Public Pausado As Boolean
    Private ReadOnly entrada As String
    Private posicao As Long
    Private thr As Thread
    Private acao As Action(Of String)
    Private conectou As Action

    Sub New(chave As String)
        Dim raiz As String = Environment.GetEnvironmentVariable("DISPOSITIVOS")
        If String.IsNullOrEmpty(raiz) Then raiz = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dispositivos")
        Pasta = Path.Combine(raiz, chave)
        entrada = Arquivo("entrada.txt")
    End Sub

    Function Arquivo(nome As String) As String
        Return Path.Combine(Pasta, nome)
    End Function

    ReadOnly Property Iniciado As Boolean
        Get
            Return thr IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' From now on, each line added to entrada.txt goes to aoReceber, on the device's own thread, which first
    ''' runs aoConectar (the device connects a moment after it is started, once its folder exists).
    ''' </summary>
    Sub Iniciar(aoReceber As Action(Of String), Optional aoConectar As Action = Nothing)
        If thr IsNot Nothing Then Exit Sub
        acao = aoReceber
        conectou = aoConectar
        posicao = If(File.Exists(entrada), New FileInfo(entrada).Length, 0)
        thr = New Thread(AddressOf Escuta) With {.IsBackground = True}
        thr.Start()
    End Sub

    Sub Parar()
        Dim t As Thread = thr
        thr = Nothing
        If t IsNot Nothing AndAlso t IsNot Thread.CurrentThread Then t.Join()
    End Sub

    Sub Responde(linha As String)
        File.AppendAllText(Arquivo("resposta.txt"), linha & Environment.NewLine)
    End Sub

    Private Sub Escuta()
        Dim eu As Thread = Thread.CurrentThread
        Dim conectado As Boolean = False
        While thr Is eu
            Thread.Sleep(200)
            If Not conectado AndAlso Directory.Exists(Pasta) Then
                conectado = True
                If conectou IsNot Nothing Then Entrega(conectou)
            End If
            If conectado AndAlso Not Pausado Then
                For Each linha As String In NovasLinhas()
                    Entrega(Sub() acao(linha))
                Next
            End If
        End While
    End Sub

    ''' <summary>
    ''' A fault in the program's handler does not stop the device.
    ''' </summary>
    Private Sub Entrega(aviso As Action)
        Try
            aviso()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The complete lines written to entrada.txt since the last call.
    ''' </summary>
    Private Function NovasLinhas() As List(Of String)
        Dim linhas As New List(Of String)
        If Not File.Exists(entrada) Then Return linhas
        Try
            Using fs As New FileStream(entrada, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                If fs.Length < posicao Then posicao = 0
                Dim resto(CInt(fs.Length - posicao) - 1) As Byte
                fs.Position = posicao
                fs.Read(resto, 0, resto.Length)
                Dim fim As Integer = Array.LastIndexOf(resto, CByte(10))
                If fim < 0 Then Return linhas
                posicao += fim + 1
                For Each linha As String In Encoding.UTF8.GetString(resto, 0, fim).Split(ChrW(10))
                    linha = linha.TrimEnd(ChrW(13))
                    If linha <> "" Then linhas.Add(linha)
                Next
            End Using
        Catch ex As IOException
        End Try
        Return linhas
    End Function

End Class
