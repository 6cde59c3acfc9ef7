' Stand-in for the Henry 7x SDK (Kernel7x, a COM library: Alternativo/AlternativoClass, with Hamster building its
' biometric user records). Each card added is a device folder dispositivos\<key>\ (DISPOSITIVOS unset: beside the
' running executable), key = its IP address, else its number ("gprs<n>" for GPRS); the thread index is the card's
' place in the order added. What is sent lands there, one file per kind (relogio, acesso, periodos, horarios,
' sirenes, feriados, mensagens, funcoes, empregador, usuarios, digitais .txt); registros.txt holds the off-line
' punches (dd/MM/yyyy HH:mm;badge;E|S[;function]) and afd.txt the AFD. Once connected, each line added to
' entrada.txt (badge[;E|S|G[;function[;dd/MM/yyyy HH:mm, the card's clock, else now]]]) is a swipe (OnRegistro),
' answered in resposta.txt (message;L|N).
Imports System.IO
Imports System.Text
Imports System.Threading

Namespace Kernel7x

    Public Enum SFlagRegistro
        sfRegistro = 0
        sfGiro = 4
    End Enum

    Public Enum SFonteEntrada
        sfTeclado = 0
        sfCartao = 1
    End Enum

    Public Enum STipoNegado
        snNenhum = 4
    End Enum

    Public Enum SAcessoOnline
        saNegado = 0
        saLiberado = 129
    End Enum

    Public Enum SAcessoOffline
        soHorNormal
        soLiberado
        soSemAcesso
    End Enum

    Public Enum SMsgEstilo
        msTexto
    End Enum

    Public Enum SIdEmpregador
        Sid_empre_cgc
        Sid_empre_cei
    End Enum

    Public Enum SOperacaoUsuarioEquipamento
        ouInsert
        ouAlter
        ouDelete
    End Enum

    ''' <summary>
    ''' Builds the record Bio_CarregaTemplate/Bio_EnvTemplate take from a template of one character a byte:
    ''' badge;master;template in Base64.
    ''' </summary>
    Public Class Hamster
        Public Function SetUser(template As String, nIdentificador As String, master As Boolean) As String
            Return nIdentificador & ";" & If(master, "1", "0") & ";" & Convert.ToBase64String(template.Select(Function(c) CByte(Asc(c))).ToArray)
        End Function
    End Class

    Public Class AlternativoClass
        Inherits Alternativo
    End Class

    Public Class Alternativo

        Public Event OnExistOff(pThreadIndex As Integer, pCount As Integer, pNumRel As Byte)
        Public Event OnRegistro(pThreadIndex As Integer)
        Public Event OnStatus(pThreadIndex As Integer, pDeviceID As Integer, pStatus As Integer)
        Public Event OnColetaEventos(pThreadIndex As Integer, pResultado As Boolean, pQtdeRegColetados As Integer, pPathAFD As String)

        Private Const CAPACIDADE_DIGITAIS As Integer = 1000

        Private Class Card
            Public Numero As Integer
            Public Pasta As String
            Public Conectado As Boolean
            Public Informado As Boolean
            Public ConectaEm As Date
            Public Posicao As Long
            Public UltimoErro As Integer
            Public Registro As String
            Public Pacote As New List(Of String)
            Public Leitura As New Queue(Of String)
            Public Listas As New Dictionary(Of String, List(Of String))
        End Class

        Private cards As New List(Of Card)
        Private templates As New List(Of String)
        Private nivelSeguranca As Byte
        Private thr As Thread

#Region "Cards"
        Private Function NovoCard(numero As Integer, chave As String) As Integer
            Dim raiz As String = Environment.GetEnvironmentVariable("DISPOSITIVOS")
            If String.IsNullOrEmpty(raiz) Then raiz = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dispositivos")
            Dim c As New Card With {.Numero = numero, .Pasta = Path.Combine(raiz, chave)}
            Directory.CreateDirectory(c.Pasta)
            SyncLock cards
                cards.Add(c)
                If thr Is Nothing Then
                    thr = New Thread(AddressOf Observa) With {.IsBackground = True}
                    thr.Start()
                End If
                Return cards.Count - 1
            End SyncLock
        End Function

        Public Function AdicionaCardSerial(numero As Integer, porta As String, velocidade As Integer, halfDuplex As Boolean, modoComunicacao As Integer) As Integer
            Return NovoCard(numero, numero.ToString)
        End Function

        Public Function AdicionaCardSerial485(numero As Integer, porta As String, velocidade As Integer, halfDuplex As Boolean, modoComunicacao As Integer) As Integer
            Return NovoCard(numero, numero.ToString)
        End Function

        Public Function AdicionaCardTcpIp(ip As String, complemento As String, senha As Integer, halfDuplex As Boolean, modoComunicacao As Integer) As Integer
            Return NovoCard(0, ip)
        End Function

        Public Function AdicionaCardGPRS(halfDuplex As Boolean, senha As Integer, numero As Integer) As Integer
            Return NovoCard(numero, "gprs" & numero.ToString)
        End Function

        Public Function RemoveCard(ti As Integer) As Boolean
            cards(ti) = Nothing
            Return True
        End Function

        ''' <summary>
        ''' The card connects a moment later, on the SDK's thread (OnStatus, then OnExistOff if it holds punches): as a
        ''' real link, not before the program has put it in its list of equipments.
        ''' </summary>
        Public Sub SetConectado(ti As Integer, conectado As Boolean)
            cards(ti).Conectado = conectado
            cards(ti).ConectaEm = Now.AddMilliseconds(300)
            cards(ti).Informado = False
        End Sub

        Public Function ThreadLastError(ti As Integer) As Integer
            Return cards(ti).UltimoErro
        End Function

        Public Sub SetSecurityLevel(nivel As Byte)
            nivelSeguranca = nivel
        End Sub

        Public Sub BeginLargeTransfer(ti As Integer)
        End Sub

        Public Sub EndLargeTransfer(ti As Integer)
        End Sub

        Private Sub Observa()
            While True
                For ti As Integer = 0 To cards.Count - 1
                    Dim c As Card = cards(ti)
                    If c Is Nothing OrElse Not c.Conectado OrElse Now < c.ConectaEm Then Continue For
                    Try
                        If Not c.Informado Then
                            c.Informado = True
                            c.Posicao = If(File.Exists(Arquivo(c, "entrada.txt")), New FileInfo(Arquivo(c, "entrada.txt")).Length, 0)
                            RaiseEvent OnStatus(ti, c.Numero, 0)
                            Dim guardados As Integer = Linhas(c, "registros.txt").Count
                            If guardados > 0 Then RaiseEvent OnExistOff(ti, guardados, 0)
                        End If
                        For Each linha As String In NovasLinhas(c)
                            c.Registro = linha
                            RaiseEvent OnRegistro(ti)
                        Next
                    Catch ex As Exception
                    End Try
                Next
                Thread.Sleep(200)
            End While
        End Sub

        Private Function NovasLinhas(c As Card) As List(Of String)
            Dim novas As New List(Of String)
            If Not File.Exists(Arquivo(c, "entrada.txt")) Then Return novas
            Using fs As New FileStream(Arquivo(c, "entrada.txt"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                If fs.Length < c.Posicao Then c.Posicao = 0
                Dim resto(CInt(fs.Length - c.Posicao) - 1) As Byte
                fs.Position = c.Posicao
                fs.Read(resto, 0, resto.Length)
                Dim fim As Integer = Array.LastIndexOf(resto, CByte(10))
                If fim < 0 Then Return novas
                c.Posicao += fim + 1
                For Each linha As String In Encoding.UTF8.GetString(resto, 0, fim).Split(ChrW(10))
                    If linha.TrimEnd(ChrW(13)) <> "" Then novas.Add(linha.TrimEnd(ChrW(13)))
                Next
            End Using
            Return novas
        End Function
#End Region

#Region "Files"
        ''' <summary>
        ''' The card, its last error cleared for a new operation.
        ''' </summary>
        Private Function Opera(ti As Integer) As Card
            cards(ti).UltimoErro = 0
            Return cards(ti)
        End Function

        Private Function Arquivo(c As Card, nome As String) As String
            Return Path.Combine(c.Pasta, nome)
        End Function

        Private Function Linhas(c As Card, nome As String) As List(Of String)
            If Not File.Exists(Arquivo(c, nome)) Then Return New List(Of String)
            Return File.ReadAllLines(Arquivo(c, nome)).Where(Function(l) l <> "").ToList
        End Function

        Private Sub Grava(c As Card, nome As String, conteudo As IEnumerable(Of String))
            File.WriteAllLines(Arquivo(c, nome), conteudo)
        End Sub

        Private Shared Function Junta(ParamArray valores() As Object) As String
            Return String.Join(";", valores.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("dd/MM/yyyy HH:mm"), CStr(If(IsDBNull(v), "", v)))))
        End Function

        ''' <summary>
        ''' Keeps a line of a list that the matching Envia* sends.
        ''' </summary>
        Private Sub Adiciona(ti As Integer, nome As String, linha As String)
            Dim c As Card = Opera(ti)
            If Not c.Listas.ContainsKey(nome) Then c.Listas(nome) = New List(Of String)
            c.Listas(nome).Add(linha)
        End Sub

        Private Function Envia(ti As Integer, nome As String) As Boolean
            Dim c As Card = Opera(ti)
            Grava(c, nome, If(c.Listas.ContainsKey(nome), c.Listas(nome), New List(Of String)))
            c.Listas.Remove(nome)
            Return True
        End Function
#End Region

#Region "Punches"
        Public Function RecebeQtRegistros(ti As Integer) As Integer
            Return Linhas(Opera(ti), "registros.txt").Count
        End Function

        ''' <summary>
        ''' Takes up to 100 punches; none left is error 12.
        ''' </summary>
        Public Function RecebePacote(ti As Integer) As Boolean
            Dim c As Card = Opera(ti)
            c.Pacote = Linhas(c, "registros.txt").Take(100).ToList
            c.Leitura = New Queue(Of String)(c.Pacote)
            If c.Pacote.Count = 0 Then c.UltimoErro = 12
            Return c.Pacote.Count > 0
        End Function

        Public Function QuantRegsColetados(ti As Integer) As Integer
            Return cards(ti).Pacote.Count
        End Function

        Public Sub RegistroOff(ti As Integer, ByRef numeroEquip As Byte, ByRef funcao As Byte, ByRef pis As String, ByRef dataHora As Date, ByRef flagRegistro As SFlagRegistro, ByRef livre As Boolean, ByRef vazio As Boolean, ByRef master As Boolean, ByRef visitante As Boolean, ByRef fonteEntrada As SFonteEntrada, ByRef flagNegado As STipoNegado)
            Dim c As Card = Opera(ti)
            Dim campos() As String = c.Leitura.Dequeue.Split(";"c)
            dataHora = Date.ParseExact(campos(0), "dd/MM/yyyy HH:mm", Nothing)
            LeRegistro(c, campos.Skip(1).ToArray, numeroEquip, funcao, pis, flagRegistro, livre, fonteEntrada, flagNegado)
            vazio = False
            master = False
            visitante = False
        End Sub

        Public Function ApagaUltimoPacote(ti As Integer) As Boolean
            Dim c As Card = Opera(ti)
            Grava(c, "registros.txt", Linhas(c, "registros.txt").Skip(c.Pacote.Count).ToList)
            c.Pacote.Clear()
            Return True
        End Function

        Public Sub RegistroOn(ti As Integer, ByRef numeroEquip As Byte, ByRef funcao As Byte, ByRef pis As String, ByRef dataHora As Date, ByRef flagRegistro As SFlagRegistro, ByRef livre As Boolean, ByRef master As Boolean, ByRef vazio As Boolean, ByRef visitante As Boolean, ByRef fonteEntrada As SFonteEntrada, ByRef flagNegado As STipoNegado)
            Dim c As Card = Opera(ti)
            Dim campos() As String = c.Registro.Split(";"c)
            dataHora = If(campos.Length > 3, Date.ParseExact(campos(3), "dd/MM/yyyy HH:mm", Nothing), Now)
            LeRegistro(c, campos, numeroEquip, funcao, pis, flagRegistro, livre, fonteEntrada, flagNegado)
            master = False
            vazio = False
            visitante = False
        End Sub

        ''' <summary>
        ''' badge[;E|S|G[;function]]: livre is the way out, G a turn of the turnstile, no function is 255.
        ''' </summary>
        Private Sub LeRegistro(c As Card, campos() As String, ByRef numeroEquip As Byte, ByRef funcao As Byte, ByRef pis As String, ByRef flagRegistro As SFlagRegistro, ByRef livre As Boolean, ByRef fonteEntrada As SFonteEntrada, ByRef flagNegado As STipoNegado)
            numeroEquip = c.Numero
            pis = campos(0)
            livre = campos.Length > 1 AndAlso campos(1) = "S"
            flagRegistro = If(campos.Length > 1 AndAlso campos(1) = "G", SFlagRegistro.sfGiro, SFlagRegistro.sfRegistro)
            funcao = If(campos.Length > 2 AndAlso campos(2) <> "", Byte.Parse(campos(2)), 255)
            fonteEntrada = SFonteEntrada.sfCartao
            flagNegado = STipoNegado.snNenhum
        End Sub

        Public Sub RespostaOn(ti As Integer, flag As SAcessoOnline, mensagem As String, tempo As Integer)
            File.AppendAllText(Arquivo(Opera(ti), "resposta.txt"), mensagem & ";" & If(flag = SAcessoOnline.saLiberado, "L", "N") & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Copies the AFD to caminhoAFD and reports it through OnColetaEventos before returning.
        ''' </summary>
        Public Function ColetaEventos(ti As Integer, caminhoAFD As String) As Boolean
            Return ColetaEventosEx(ti, caminhoAFD, Date.MinValue, "", "", "", "", SIdEmpregador.Sid_empre_cgc)
        End Function

        ''' <summary>
        ''' As ColetaEventos, only the lines of the day desde onward.
        ''' </summary>
        Public Function ColetaEventosEx(ti As Integer, caminhoAFD As String, desde As Date, cnpj As String, cei As String, razaoSocial As String, local As String, tipo As SIdEmpregador) As Boolean
            Dim c As Card = Opera(ti)
            Dim dia As Date
            Dim afd As List(Of String) = Linhas(c, "afd.txt").Where(Function(l) desde = Date.MinValue OrElse (l.Length >= 18 AndAlso Date.TryParseExact(l.Substring(10, 8), "ddMMyyyy", Nothing, Globalization.DateTimeStyles.None, dia) AndAlso dia >= desde.Date)).ToList
            File.WriteAllLines(caminhoAFD, afd)
            RaiseEvent OnColetaEventos(ti, True, afd.Count, caminhoAFD)
            Return True
        End Function

        Public Sub PararColetaEventos(ti As Integer)
        End Sub
#End Region

#Region "Lists sent"
        Public Function EnviaDataHora(ti As Integer, dataHora As Date) As Boolean
            Grava(Opera(ti), "relogio.txt", {dataHora.ToString("dd/MM/yyyy HH:mm:ss")})
            Return True
        End Function

        Public Sub Add_ItemAcesso(ti As Integer, matricula As String, horario As Integer, operacao As SAcessoOffline, validadeInicio As Date, validadeFim As Date, temValidade As Boolean, opcao1 As Boolean, opcao2 As Boolean, opcao3 As Boolean, verificarDigital As Boolean, master As Boolean, visitante As Boolean)
            Adiciona(ti, "acesso.txt", Junta(matricula, horario, operacao.ToString, If(temValidade, Junta(validadeInicio, validadeFim), ";"), verificarDigital, master, visitante))
        End Sub

        Public Sub Add_Periodo(ti As Integer, horario As Object, tolerancia As Object, domingo As Object, segunda As Object, terca As Object, quarta As Object, quinta As Object, sexta As Object, sabado As Object, feriado As Object)
            Adiciona(ti, "periodos.txt", Junta(horario, tolerancia, domingo, segunda, terca, quarta, quinta, sexta, sabado, feriado))
        End Sub

        Public Sub Add_Horario(ti As Integer, periodos As String, ByRef codigo As Integer)
            Dim c As Card = cards(ti)
            codigo = If(c.Listas.ContainsKey("horarios.txt"), c.Listas("horarios.txt").Count, 0) + 1
            Adiciona(ti, "horarios.txt", Junta(codigo, periodos))
        End Sub

        Public Function EnviaListaAcesso(ti As Integer) As Boolean
            Return Envia(ti, "acesso.txt")
        End Function

        Public Function EnviaPeriodos(ti As Integer) As Boolean
            Return Envia(ti, "periodos.txt")
        End Function

        Public Function EnviaHorarios(ti As Integer) As Boolean
            Return Envia(ti, "horarios.txt")
        End Function

        Public Sub Add_Acionamento(ti As Integer, horario As Object, tempo As Object, domingo As Object, segunda As Object, terca As Object, quarta As Object, quinta As Object, sexta As Object, sabado As Object, feriado As Object)
            Adiciona(ti, "sirenes.txt", Junta(horario, tempo, domingo, segunda, terca, quarta, quinta, sexta, sabado, feriado))
        End Sub

        Public Function EnviaAcionamentos(ti As Integer) As Boolean
            Return Envia(ti, "sirenes.txt")
        End Function

        Public Sub Add_Feriado(ti As Integer, data As Date)
            Adiciona(ti, "feriados.txt", data.ToString("dd/MM/yyyy"))
        End Sub

        Public Function EnviaFeriados(ti As Integer) As Boolean
            Return Envia(ti, "feriados.txt")
        End Function

        Public Sub Add_MsgEspec(ti As Integer, estilo As SMsgEstilo, tempo As Object, linha1 As String, linha2 As String, matriculas As String, data As Object, todosDias As Object)
            Adiciona(ti, "mensagens.txt", Junta(tempo, linha1, linha2, matriculas, data, todosDias))
        End Sub

        Public Function EnviaMsgsEspecificas(ti As Integer) As Boolean
            Return Envia(ti, "mensagens.txt")
        End Function

        Public Sub Add_Funcao(ti As Integer, ativar As Object, liberarAcesso As Object, mensagem As String, tempo As Object)
            Adiciona(ti, "funcoes.txt", Junta(ativar, liberarAcesso, mensagem, tempo))
        End Sub

        Public Function EnviaFuncoes(ti As Integer) As Boolean
            Return Envia(ti, "funcoes.txt")
        End Function

        Public Function EnviaDadosEmpregador(ti As Integer, razaoSocial As String, local As String, cnpjCpf As String, cei As String, tipo As SIdEmpregador) As Boolean
            Grava(Opera(ti), "empregador.txt", {razaoSocial, local, cnpjCpf, cei, tipo.ToString})
            Return True
        End Function
#End Region

#Region "Users (pis;matricula;nome;verificar digital)"
        ''' <summary>
        ''' Inserts or replaces the user of that PIS, or deletes it (error 19 when it is not there).
        ''' </summary>
        Public Function EnviaUsuarioEquipamento(ti As Integer, matricula As String, pis As String, nome As String, verificarDigital As Boolean, operacao As SOperacaoUsuarioEquipamento) As Boolean
            Dim c As Card = Opera(ti)
            Dim usuarios As List(Of String) = Linhas(c, "usuarios.txt")
            Dim outros As List(Of String) = usuarios.Where(Function(l) l.Split(";"c)(0) <> pis).ToList
            If operacao = SOperacaoUsuarioEquipamento.ouDelete AndAlso outros.Count = usuarios.Count Then
                c.UltimoErro = 19
                Return False
            End If
            If operacao <> SOperacaoUsuarioEquipamento.ouDelete Then outros.Add(Junta(pis, matricula, nome, verificarDigital))
            Grava(c, "usuarios.txt", outros)
            Return True
        End Function

        Public Function RecebeListaUsuarioEquipamento(ti As Integer) As Boolean
            Dim c As Card = Opera(ti)
            c.Leitura = New Queue(Of String)(Linhas(c, "usuarios.txt"))
            Return True
        End Function

        ''' <summary>
        ''' The next user read; matricula "" after the last.
        ''' </summary>
        Public Sub Rec_UsuarioEquipamento(ti As Integer, ByRef matricula As String, ByRef pis As String, ByRef nome As String, ByRef verificarDigital As Boolean, ByRef operacao As SOperacaoUsuarioEquipamento, primeiraLeitura As Boolean)
            Dim c As Card = Opera(ti)
            If c.Leitura.Count = 0 Then
                matricula = ""
                Exit Sub
            End If
            Dim campos() As String = c.Leitura.Dequeue.Split(";"c)
            pis = campos(0)
            matricula = campos(1)
            nome = campos(2)
            verificarDigital = Boolean.Parse(campos(3))
        End Sub
#End Region

#Region "Fingerprints (badge;finger;master;template in Base64); the template code is the badge"
        Public Sub Bio_DropTemplates()
            templates.Clear()
        End Sub

        ''' <summary>
        ''' Loads a user record (Hamster.SetUser) into the PC-side matcher.
        ''' </summary>
        Public Function Bio_CarregaTemplate(usuario As String) As Boolean
            templates.Add(usuario)
            Return True
        End Function

        Private Function Digitais(c As Card) As List(Of String)
            Return Linhas(c, "digitais.txt")
        End Function

        Public Function Bio_UsuariosQuant(ti As Integer) As Integer
            Return Digitais(Opera(ti)).Count
        End Function

        Public Function Bio_UsuariosQuantLivre(ti As Integer) As Integer
            Return CAPACIDADE_DIGITAIS - Digitais(Opera(ti)).Count
        End Function

        Public Function Bio_RecListaUsuarios(ti As Integer) As Boolean
            Dim c As Card = Opera(ti)
            c.Leitura = New Queue(Of String)(Digitais(c))
            Return True
        End Function

        ''' <summary>
        ''' The next fingerprint listed; pis "" after the last.
        ''' </summary>
        Public Sub Bio_GetUsuario(ti As Integer, ByRef pis As String, ByRef templateId As String, ByRef dedo As Byte, ByRef master As Boolean)
            Dim c As Card = Opera(ti)
            If c.Leitura.Count = 0 Then
                pis = ""
                Exit Sub
            End If
            Dim campos() As String = c.Leitura.Dequeue.Split(";"c)
            pis = campos(0)
            templateId = campos(0)
            dedo = Byte.Parse(campos(1))
            master = campos(2) = "1"
        End Sub

        Public Function Bio_UsuarioExiste(ti As Integer, templateCodigo As String) As Boolean
            Return Digitais(Opera(ti)).Any(Function(l) l.Split(";"c)(0) = templateCodigo)
        End Function

        ''' <summary>
        ''' Stores a user record (Hamster.SetUser) as the user's next finger.
        ''' </summary>
        Public Function Bio_EnvTemplate(ti As Integer, usuario As String) As Boolean
            Dim c As Card = Opera(ti)
            Dim campos() As String = usuario.Split(";"c)
            Dim digitaisCard As List(Of String) = Digitais(c)
            digitaisCard.Add(Junta(campos(0), digitaisCard.Where(Function(l) l.Split(";"c)(0) = campos(0)).Count, campos(1), campos(2)))
            Grava(c, "digitais.txt", digitaisCard)
            Return True
        End Function

        ''' <summary>
        ''' The first template of the code: a 4-character header, then one character per byte. "" when there is none.
        ''' </summary>
        Public Function Bio_RecTemplate(ti As Integer, templateCodigo As String) As String
            Dim c As Card = Opera(ti)
            Dim linha As String = Digitais(c).FirstOrDefault(Function(l) l.Split(";"c)(0) = templateCodigo)
            If linha Is Nothing Then
                c.UltimoErro = 15
                Return ""
            End If
            Dim campos() As String = linha.Split(";"c)
            Dim texto As New StringBuilder("T" & Integer.Parse(campos(1)).ToString("000"))
            For Each b As Byte In Convert.FromBase64String(campos(3))
                texto.Append(Chr(b))
            Next
            Return texto.ToString
        End Function

        ''' <summary>
        ''' Deletes every template of the code (error 19 when there is none).
        ''' </summary>
        Public Function Bio_DelTemplate(ti As Integer, templateCodigo As String, todos As Boolean) As Boolean
            Dim c As Card = Opera(ti)
            Dim digitaisCard As List(Of String) = Digitais(c)
            Dim outras As List(Of String) = digitaisCard.Where(Function(l) l.Split(";"c)(0) <> templateCodigo).ToList
            If outras.Count = digitaisCard.Count Then
                c.UltimoErro = 19
                Return False
            End If
            Grava(c, "digitais.txt", outras)
            Return True
        End Function

        Public Function Bio_DelTemplateTodas(ti As Integer) As Boolean
            Grava(Opera(ti), "digitais.txt", New String() {})
            Return True
        End Function
#End Region

    End Class

End Namespace
