Imports Ponto4Online, System.ServiceModel
Imports Galnelia.Com8x
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing
Imports System.Reflection
Imports Galnelia.ControlsNet

''' <summary>
''' Shared module for a program that talks to networked devices through Comunicacao8x, either
''' directly or through an online WCF service. It reads and rewrites per-device key=value ".cfg"
''' files, creates configured Comunicacao8x objects, and routes connect, disconnect and wrapped
''' server calls according to ComunicarPeloServicoOnline. It also holds check-digit validators for
''' PIS, CNPJ, CEI and CPF, plus text, encryption and logging helpers. Configs is the state they
''' share: AppPath and Numero must be set before any config-file helper runs, and when any of its
''' automatic flags is set, Mensagem logs instead of showing dialogs. In online mode, Conectar must
''' run before Desconectar, because it creates the ServicoOnline channel that Desconectar uses.
''' </summary>
Module modPRINCIPAL

    ''' <summary>
    ''' Per-device settings filled by CarregarConfiguracoesEquipamento. Text values are kept as raw
    ''' strings; booleans are true only when the file holds exactly "True" (case-sensitive); numeric
    ''' fields are converted implicitly from the file text.
    ''' </summary>
    Public Class ConfiguracoesEquipamento

        Public Serial As String
        Public MensagemDisplay As String
        ''' <summary>
        ''' Filled with the decrypted value, because the file stores "senhamenu" as EncryptData
        ''' output.
        ''' </summary>
        Public SenhaMenu As String
        ''' <summary>
        ''' Loaded through implicit String-to-Decimal conversion, so non-numeric text in the file
        ''' throws during loading.
        ''' </summary>
        Public Volume As Decimal
        Public TipoCorte As String
        Public LayoutTeclado As String
        Public GerenciamentoInteligente As Boolean
        Public StatusOn As Boolean
        Public EventosOn As Boolean
        Public UltimoNsr As String

        Public PortaTcp As String
        Public MascaraSubrede As String
        Public Gateway As String
        Public Dns As String
        Public EnderecoMac As String
        Public ConexaoSegura As Boolean
        Public IpConexaoSegura As String

        Public VelocidadeComunicacaoSerial As String
        Public TipoLeitora As String

        ''' <summary>
        ''' Holds the Comunicacao8x.TipoBiometria enum value, stored as an Integer, that
        ''' ConverterTipoBiometria(String) returns for the file's letter code.
        ''' </summary>
        Public ModuloBiometrico As Integer
        Public HabilitaTeclado As Boolean
        Public HabilitaBeepTeclado As Boolean
        Public BioSensibilidade As Integer
        Public BioSeguranca As Integer
        Public BioQualidade As Integer
        Public BioMinimoQualidade As Integer
        Public BioModoRapido As Integer
        Public BioAmbienteExterno As Boolean
        Public BioAutoOn As Boolean
        Public Bio1N As Boolean

        Public HabilitaHorarioVerao As Boolean
        Public HorarioVeraoInicio As String
        Public HorarioVeraoFim As String

        Public SalvarEnvioEmArquivoTexto As Boolean
        Public DesativarIcmp As Boolean
        ''' <summary>
        ''' Inverted when loaded: it is True unless the "naotemconfiguracaocorte" line holds exactly
        ''' "True".
        ''' </summary>
        Public NaoTemConfiguracaoCorte As Boolean
        Public ComunicandoViaWiFi As Boolean

        Public Usuario As String
        Public SenhaUsuario As String
        Public UltimoEnderecoMemoria As String
        Public TipoRecebimento As String
        Public ModoTcp As String
        Public IpServidor As String
        Public GravarLogs As Boolean

    End Class

    Public Structure ConfiguracoesCadastroDigitais

        Public DetectarCentroDedo As Boolean
        Public MinimoDigitais As Integer
        Public QualidadeMinima As Integer

    End Structure

    ''' <summary>
    ''' Run-wide settings kept in the module-level Configs value. Because Configs is a module field
    ''' and not a copy, assignments to its members change the shared state in place.
    ''' </summary>
    Public Structure stuCONFIGS

        Public AppPath As String 'Exemplo C:\Program Files\Galnelia\Ponto
        Public ComunicarPeloServicoOnline As Boolean

        ''' <summary>
        ''' Copied into every object that CriaObjetoPrisma creates.
        ''' </summary>
        Public TipoComu As Comunicacao8x.TipoComunicacao
        Public IP As String
        Public Numero As String ' Executada=1 Exe2=2  Exe3=3...
        Public DataAutomatico As Boolean
        Public FuncionariosAutomatico As Boolean
        Public BatidasAutomatico As Boolean
        Public HorariosAutomatico As Boolean
        Public AcionamentosAutomatico As Boolean

    End Structure

    ''' <summary>
    ''' Proxy channel created by Conectar in online mode and later used by Desconectar; it stays
    ''' Nothing until a connection has been attempted.
    ''' </summary>
    Public ServicoOnline As Ponto4Online.IServidorComunicacao

    ''' <summary>
    ''' Key text for EncryptData and DecryptData. Changing it makes values already stored encrypted,
    ''' such as "senhamenu", impossible to decrypt.
    ''' </summary>
    Private Const minhaChave As String = "<chave-criptografia>"

    Public WithEvents ClienteOnline As New Ponto4Online.ClienteWcfOnline

    ''' <summary>
    ''' Read by CriaObjetoPrisma. Only three values are copied as they are; any other value makes
    ''' the created object use GalneliaPrisma.
    ''' </summary>
    Public ModeloEquipamento As Comunicacao8x.ModeloEquipamento = 0

    Public UsaPortaria671 As Boolean

    ''' <summary>
    ''' Used as the MsgBox title and, with "/" replaced by "-", as the suffix of the log file name.
    ''' It starts empty, so GravaLog falls back to its fixed suffix.
    ''' </summary>
    Public NomePersonalizado As String = String.Empty

    Public Configs As New stuCONFIGS

    Public SemImpressora As Boolean = False

    Public SemEnvioArquivo As Boolean = False

    Public ListaEquipamentosBobina As New List(Of Integer)

    Public FuncionarioIDBio As Integer

    Public Equipamento7x As Boolean

    Public ConfiguracaoCadastroDigitais As ConfiguracoesCadastroDigitais

    ''' <summary>
    ''' Module-level switch that Conectar and Desconectar read; it is separate from
    ''' Configs.ComunicarPeloServicoOnline.
    ''' </summary>
    Public ComunicarPeloServicoOnline As Boolean

    Public ValidarCrc As Boolean

    ''' <summary>
    ''' Returns False without touching the object when the .cfg file is missing. Otherwise it
    ''' applies every recognised key line by line, so a key that appears twice ends with the value
    ''' of its last occurrence.
    ''' </summary>
    Public Function CarregarConfiguracoesEquipamento(configuracoesEquipamento As ConfiguracoesEquipamento) As Boolean

        Dim nomeArquivo As String
        ' Built from Configs.AppPath and Configs.Numero, so both must already be set.
        nomeArquivo = modPRINCIPAL.RetornaNomeArquivoConfigs

        If System.IO.File.Exists(nomeArquivo) Then

            Using st As StreamReader = New StreamReader(nomeArquivo)

                ' Reads until the end of the stream, so lines after a malformed line are still
                ' processed.
                While st.EndOfStream = False

                    Dim linha As String = st.ReadLine
                    ' Only the first "=" splits the line, so a value may itself contain "=" (for
                    ' example "mensagemdisplay=a=b" gives "a=b").
                    Dim p As Integer = linha.IndexOf("="c)

                    ' Lines with no "=" are skipped. Key matching ignores case, but values keep
                    ' their original text.
                    If Not String.IsNullOrEmpty(linha) And p <> -1 Then
                        Dim nome As String = linha.Substring(0, p).ToLower

                        Select Case nome

                            Case "serialequipamento" : configuracoesEquipamento.Serial = linha.Substring(p + 1)
                            ' These keys are recognised but deliberately left unapplied; Numero
                            ' and the connection type come from Configs instead.
                            Case "numeroequipamento" :
                            Case "mensagemdisplay" : configuracoesEquipamento.MensagemDisplay = linha.Substring(p + 1)
                            Case "senhamenu" : configuracoesEquipamento.SenhaMenu = modPRINCIPAL.DecryptData(linha.Substring(p + 1))
                            Case "volume" : configuracoesEquipamento.Volume = linha.Substring(p + 1)
                            Case "tipocorte" : configuracoesEquipamento.TipoCorte = linha.Substring(p + 1)
                            Case "layoutteclado" : configuracoesEquipamento.LayoutTeclado = linha.Substring(p + 1)
                            ' The comparison is exact and case-sensitive, so "true" or "TRUE"
                            ' loads as False.
                            Case "gerenciamentointeligente" : configuracoesEquipamento.GerenciamentoInteligente = (linha.Substring(p + 1).Equals("True"))
                            Case "statuson" : configuracoesEquipamento.StatusOn = (linha.Substring(p + 1).Equals("True"))
                            Case "eventoson" : configuracoesEquipamento.EventosOn = (linha.Substring(p + 1).Equals("True"))

                            Case "ultimonsr" : configuracoesEquipamento.UltimoNsr = linha.Substring(p + 1)

                            Case "tipocomunicacao" :
                            Case "ipequipamento" :

                            Case "portatcp" : configuracoesEquipamento.PortaTcp = linha.Substring(p + 1)
                            Case "mascarasubrede" : configuracoesEquipamento.MascaraSubrede = linha.Substring(p + 1)
                            Case "gateway" : configuracoesEquipamento.Gateway = linha.Substring(p + 1)
                            Case "dns" : configuracoesEquipamento.Dns = linha.Substring(p + 1)
                            Case "mac" : configuracoesEquipamento.EnderecoMac = linha.Substring(p + 1)
                            Case "conexaosegura" : configuracoesEquipamento.ConexaoSegura = (linha.Substring(p + 1).Equals("True"))
                            Case "ipconexaosegura" : configuracoesEquipamento.IpConexaoSegura = linha.Substring(p + 1)

                            Case "velocidadecomunicacaoserial" : configuracoesEquipamento.VelocidadeComunicacaoSerial = linha.Substring(p + 1)

                            Case "tipoleitora" : configuracoesEquipamento.TipoLeitora = linha.Substring(p + 1)

                            ' The stored letter or digit code is passed through
                            ' ConverterTipoBiometria(String); an unknown code becomes
                            ' SemBiometria.
                            Case "modulobiometrico" : configuracoesEquipamento.ModuloBiometrico = ConverterTipoBiometria(linha.Substring(p + 1))
                            Case "habilitateclado" : configuracoesEquipamento.HabilitaTeclado = (linha.Substring(p + 1).Equals("True"))
                            Case "habilitabeepteclado" : configuracoesEquipamento.HabilitaBeepTeclado = (linha.Substring(p + 1).Equals("True"))
                            Case "biosensibilidade" : configuracoesEquipamento.BioSensibilidade = linha.Substring(p + 1)
                            Case "bioseguranca" : configuracoesEquipamento.BioSeguranca = linha.Substring(p + 1)
                            Case "bioqualidade" : configuracoesEquipamento.BioQualidade = linha.Substring(p + 1)
                            Case "biominqualidade" : configuracoesEquipamento.BioMinimoQualidade = linha.Substring(p + 1)
                            Case "biomodorapido" : configuracoesEquipamento.BioModoRapido = linha.Substring(p + 1)
                            Case "bioambienteexterno" : configuracoesEquipamento.BioAmbienteExterno = (linha.Substring(p + 1).Equals("True"))
                            Case "bioautoon" : configuracoesEquipamento.BioAutoOn = (linha.Substring(p + 1).Equals("True"))
                            Case "bio1n" : configuracoesEquipamento.Bio1N = (linha.Substring(p + 1).Equals("True"))

                            Case "habilitahorarioverao" : configuracoesEquipamento.HabilitaHorarioVerao = (linha.Substring(p + 1).Equals("True"))
                            Case "horarioveraoinicio" : configuracoesEquipamento.HorarioVeraoInicio = linha.Substring(p + 1)
                            Case "horarioveraofim" : configuracoesEquipamento.HorarioVeraoFim = linha.Substring(p + 1)

                            Case "salvarenviotexto" : configuracoesEquipamento.SalvarEnvioEmArquivoTexto = (linha.Substring(p + 1).Equals("True"))
                            Case "desativaricmp" : configuracoesEquipamento.DesativarIcmp = (linha.Substring(p + 1).Equals("True"))
                            ' Stores the negation of the file value: "True" gives False, and
                            ' anything else, including an empty value, gives True.
                            Case "naotemconfiguracaocorte" : configuracoesEquipamento.NaoTemConfiguracaoCorte = (Not linha.Substring(p + 1).Equals("True"))
                            Case "comunicacaoviawifi" : configuracoesEquipamento.ComunicandoViaWiFi = (linha.Substring(p + 1).Equals("True"))
                            Case "usuario" : configuracoesEquipamento.Usuario = linha.Substring(p + 1)
                            Case "senhausuario" : configuracoesEquipamento.SenhaUsuario = linha.Substring(p + 1)
                            Case "ultimoenderecomemoria" : configuracoesEquipamento.UltimoEnderecoMemoria = linha.Substring(p + 1)
                            Case "tiporecebimento" : configuracoesEquipamento.TipoRecebimento = linha.Substring(p + 1)
                            Case "modotcp" : configuracoesEquipamento.ModoTcp = linha.Substring(p + 1)
                            Case "ipservidor" : configuracoesEquipamento.IpServidor = linha.Substring(p + 1)
                            Case "gravarlogs" : configuracoesEquipamento.GravarLogs = (linha.Substring(p + 1).Equals("True"))

                        End Select
                    End If
                End While
            End Using
            ' Returns True whenever the file exists, even if it held none of the recognised keys.
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Maps a numeric device biometric code to the letter code used in the config file, for example
    ''' 3 gives "B". Zero, negative and unknown codes all give "D".
    ''' </summary>
    Public Function ConverterTipoBiometria(tipoBiometria As Integer) As String

        Select Case tipoBiometria
            Case 1 : Return "M"
            Case 2 : Return "L"
            Case 3 : Return "B"
            Case 4 : Return "F"
            Case 5 : Return "H"
            Case 6 : Return "G"
            Case Else : Return "D"
        End Select

    End Function

    ''' <summary>
    ''' Reverse of the Integer overload, from letter code to enum. The codes "0" and "1" are
    ''' normalised first, to "M" and "D" respectively. Matching is case-sensitive, so "m" falls
    ''' through to SemBiometria.
    ''' </summary>
    Public Function ConverterTipoBiometria(tipoBiometria As String) As Comunicacao8x.TipoBiometria

        If tipoBiometria.Equals("0") Then tipoBiometria = "M"
        If tipoBiometria.Equals("1") Then tipoBiometria = "D"

        Select Case tipoBiometria
            Case "M" : Return Comunicacao8x.TipoBiometria.Morpho
            Case "L" : Return Comunicacao8x.TipoBiometria.LCap
            Case "B" : Return Comunicacao8x.TipoBiometria.Biosec
            Case "F" : Return Comunicacao8x.TipoBiometria.Futronics

            Case "H" : Return Comunicacao8x.TipoBiometria.U_are_U_4500
            Case "G" : Return Comunicacao8x.TipoBiometria.Suprema

            Case Else 'D
                Return Comunicacao8x.TipoBiometria.SemBiometria
        End Select

    End Function

    ''' <summary>
    ''' Centres the control inside its parent using integer division. Example: a Form parent of
    ''' 400x300 and a control of 100x50 give a height of 266, so Location is (150, 108).
    ''' </summary>
    Public Sub CentralizaObjeto(ByVal controle As Windows.Forms.Control, ByVal pai As Windows.Forms.Control)

        Dim Alt As Integer = pai.Height
        ' Only the parent's immediate base type is checked. The 34-pixel reduction therefore
        ' applies to classes derived directly from Form, and not to deeper subclasses or to other
        ' containers.
        If pai.GetType.BaseType Is GetType(Form) Then
            Alt = Alt - 34
        End If

        Try

            With controle
                .Location = New Point((pai.Width \ 2) - (.Width \ 2), Alt \ 2 - (.Height \ 2))
            End With

        Catch ex As Exception
#If DEBUG = 1 Then
            MsgBox("CentralizaObjeto" & vbNewLine & vbNewLine & ex.ToString, MsgBoxStyle.Information)
#End If
        End Try

    End Sub

    ''' <summary>
    ''' Appends one dash-separated block to Log-Erros.txt in the startup folder, holding the time,
    ''' message, inner exception, source and stack trace.
    ''' </summary>
    Public Sub GravaErro(ByVal e As Exception)

        Dim sbTexto As New System.Text.StringBuilder

        sbTexto.AppendLine(StrDup(30, "-"c))
        sbTexto.AppendLine(Now.ToString)
        sbTexto.AppendLine(e.Message)

        ' When there is no inner exception, a blank line is written, so every block keeps the same
        ' line layout.
        If IsNothing(e.InnerException) Then
            sbTexto.AppendLine("")
        Else
            sbTexto.AppendLine(e.InnerException.ToString)
        End If

        sbTexto.AppendLine(e.Source)
        sbTexto.AppendLine(e.StackTrace)

        ' Retries up to ten times with a 500 ms pause, so a file briefly locked by another writer
        ' does not lose the entry. After ten failures the entry is dropped without any error being
        ' raised.
        For i As Integer = 1 To 10

            Try

                Using arquivo As New System.IO.StreamWriter(Application.StartupPath() & "\Log-Erros.txt",
                                                            True, Encoding.[Default])

                    arquivo.WriteLine(sbTexto)
                    arquivo.Close()

                End Using
                Exit For

            Catch ex As Exception
                System.Threading.Thread.Sleep(500)
            End Try

        Next


    End Sub

    ''' <summary>
    ''' Selects the first item whose first column text equals xTEXTO exactly and returns True. If
    ''' nothing matches, the combo is left with no selection and the function falls through to the
    ''' default False.
    ''' </summary>
    Public Function Procura_Item_Combo(ByRef xCOMBO As secCOMBOBOX,
                                       ByVal xTEXTO As String) As Boolean

        xCOMBO.SelectedIndex = -1
        Dim i As Int32
        For i = 0 To xCOMBO.Items.Count - 1

            Dim drView As DataRowView
            ' Each item must be a DataRowView, meaning the combo must be bound to a DataTable; any
            ' other item type fails this cast.
            drView = xCOMBO.Items(i)

            If drView.Row(0).ToString = xTEXTO Then
                xCOMBO.SelectedIndex = i
                Return True
            End If
        Next

    End Function

    ''' <summary>
    ''' Encrypts the ASCII bytes of xDATA with TripleDES and returns Base64 text. An empty input
    ''' returns an empty string and is not encrypted. Characters outside ASCII become "?" before
    ''' encryption.
    ''' </summary>
    Public Function EncryptData(ByVal xDATA As String) As String
        Dim DESalg As TripleDESCryptoServiceProvider
        Dim keyString As String

        If xDATA = "" Then
            EncryptData = ""
        Else
            keyString = minhaChave

            ' MD5 Creates a 128 bit Key value which will be good for TripleDES and BlowFish
            ' but must be Truncaed For Weaker algorithim DES
            Dim MD5 As MD5CryptoServiceProvider

            MD5 = New MD5CryptoServiceProvider

            ' Raw data from the Key
            Dim KeyDataBytes() As Byte = Encoding.ASCII.GetBytes(keyString)

            ' Valid Key size is Md5.HashSize bits
            DESalg = New TripleDESCryptoServiceProvider

            ' MD5 returns a 128 hash, 3DES Takes a 192 Bit-key, so we just copy the first 
            ' 128-bits of the MD5 hash over to the first 128 and add the necessary 64 bits
            ' from the beginning(also)
            ' 
            ' This is not ideal, and is done only as a sample as an example of how the 
            ' Hashfunction provided can be used
            DESalg.Key = MD5.ComputeHash(KeyDataBytes)

            ' ECB with the provider's default padding. DecryptData sets exactly the same key and
            ' mode, so the two methods must change together.
            DESalg.Mode = CipherMode.ECB

            Dim Encryptor As ICryptoTransform = DESalg.CreateEncryptor

            Dim myASCIIEncoder As New System.Text.ASCIIEncoding
            Dim EncrytData() As Byte = Encoding.ASCII.GetBytes(xDATA)

            ' The transform pads the data to whole 8-byte blocks, so even a 1-character input
            ' gives 8 bytes, which is 12 Base64 characters.
            EncryptData = System.Convert.ToBase64String(Encryptor.TransformFinalBlock(EncrytData, 0, EncrytData.Length))
        End If

    End Function

    ''' <summary>
    ''' Inverse of EncryptData and used for the "senhamenu" setting. An empty input returns an empty
    ''' string.
    ''' </summary>
    Public Function DecryptData(ByVal xDATA As String) As String

        Dim DESalg As TripleDESCryptoServiceProvider
        Dim keyString As String

        If xDATA = "" Then
            DecryptData = ""
        Else
            keyString = minhaChave

            ' MD5 Creates a 128 bit Key value which will be good for TripleDES and BlowFish
            ' but must be Truncaed For Weaker algorithim DES
            Dim MD5 As MD5CryptoServiceProvider
            MD5 = New MD5CryptoServiceProvider

            ' Raw data from the Key
            Dim KeyDataBytes() As Byte
            KeyDataBytes = Encoding.ASCII.GetBytes(keyString)

            ' Valid Key size is Md5.HashSize bit
            DESalg = New TripleDESCryptoServiceProvider

            ' MD5 returns a 128 hash, 3DES Takes a 192 Bit-key, so we just copy the first 
            ' 128-bits of the MD5 hash over to the first 128 and add the necessary 64 bits
            ' from the beginning(also)
            ' 
            ' This is not ideal, and is done only as a sample as an example of how the 
            ' Hashfunction provided can be used

            DESalg.Key = MD5.ComputeHash(KeyDataBytes)

            DESalg.Mode = CipherMode.ECB

            Dim Decryptor As ICryptoTransform
            Decryptor = DESalg.CreateDecryptor

            ' Convert string into array of bytes
            Dim mDataByte() As Byte
            ' Text that is not valid Base64 throws a FormatException here; the exception is not
            ' caught.
            mDataByte = System.Convert.FromBase64String(xDATA)

            Dim mDecrypted() As Byte
            ' Data produced with another key or mode usually fails the padding check and throws a
            ' CryptographicException.
            mDecrypted = Decryptor.TransformFinalBlock(mDataByte, 0, mDataByte.Length)

            DecryptData = Encoding.ASCII.GetString(mDecrypted)
        End If

    End Function

    ''' <summary>
    ''' Translates a connection result into a Portuguese message for display. Unlisted values return
    ''' an empty string, so callers can tell "no message" apart from a real one.
    ''' </summary>
    Public Function RetornaMensagemResultadoConectar(resultado As Comunicacao8x.ResultadoConectar) As String

        Select Case resultado
            Case Comunicacao8x.ResultadoConectar.ErroIpNaoInformado : Return "O IP do equipamento não foi informado"
            Case Comunicacao8x.ResultadoConectar.ErroPortaNaoInformada : Return "A Porta TCP-IP de comunicação com o equipamento não foi informada"
            Case Comunicacao8x.ResultadoConectar.ErroNaoConectou : Return "Falha ao conectar com o equipamento"
            Case Comunicacao8x.ResultadoConectar.ConsultaCancelada : Return "Comunicação cancelada"
            Case Comunicacao8x.ResultadoConectar.FalhaAutenticacao : Return "Falha na autenticação com o equipamento"
            Case Comunicacao8x.ResultadoConectar.ComunicacaoExito : Return "Comunicação estabelecida com êxito"
            Case Else : Return String.Empty
        End Select

    End Function

    ''' <summary>
    ''' Translates a communication result into a Portuguese message. Any value not listed falls back
    ''' to a generic unexpected-error text and never returns an empty string.
    ''' </summary>
    Public Function RetornaMensagemResultadoComunicacao(resultado As Comunicacao8x.ResultadoComunicacao) As String

        Select Case resultado
            Case Comunicacao8x.ResultadoComunicacao.ErroConectar : Return "Não foi possível conectar ao equipamento"
            Case Comunicacao8x.ResultadoComunicacao.FalhaEnviarDados : Return "Falha ao enviar dados"
            Case Comunicacao8x.ResultadoComunicacao.FalhaReceberDados : Return "Falha ao receber dados"
            Case Comunicacao8x.ResultadoComunicacao.DadosInsuficientes : Return "Os dados recebidos são insuficientes"
            Case Comunicacao8x.ResultadoComunicacao.ErroComunicacao : Return "Houve um erro na comunicação"
            Case Comunicacao8x.ResultadoComunicacao.RespostaInvalida : Return "A resposta de comunicação é inválida"
            Case Comunicacao8x.ResultadoComunicacao.FalhaDecodificarDados : Return "Houve um erro ao decodificar a resposta"
            Case Comunicacao8x.ResultadoComunicacao.MaximoUsuarios : Return "O número máximo de usuários em um único envio foi excedido"
            Case Comunicacao8x.ResultadoComunicacao.CeiInvalido : Return "O CEI informado é inválido"
            Case Comunicacao8x.ResultadoComunicacao.ConsultaCancelada : Return "Comunicação cancelada"
            Case Comunicacao8x.ResultadoComunicacao.CartaoNaoCadastrado : Return "Usuário não encontrado no equipamento"
            Case Comunicacao8x.ResultadoComunicacao.DadosFuncionariosFaltando : Return "Alguns funcionários não possuem Nº Identificador preenchido, portando, " &
                                                                               "não foram enviados ao equipamento"
            Case Comunicacao8x.ResultadoComunicacao.ComunicacaoExito : Return "Comunicação concluída com êxito"
            Case Comunicacao8x.ResultadoComunicacao.ErroEnvioAlgunsFuncionarios : Return "Alguns funcionários não foram enviados pois o equipamento retornou erros ao cadastrá-los"
            Case Comunicacao8x.ResultadoComunicacao.DigitalJaExiste : Return "A digital informada já existe no equipamento"
            Case Comunicacao8x.ResultadoComunicacao.UsuarioSemPermissao : Return "O usuário configurado não possui permissão para executar esta operação."
            Case Comunicacao8x.ResultadoComunicacao.ErroAFD : Return "Dados do AFD estão corrompidos ou violados"
            Case Else : Return "Houve um erro inesperado na comunicação"
        End Select

    End Function

    Public Function RetornaNomeArquivoConfigs() As String

        ' AppPath is concatenated as it stands, so it must end with a path separator. Numero must
        ' convert with CInt. Example: AppPath "C:\Dados\" and Numero "3" give
        ' "C:\Dados\00003.cfg"; a value above 99999 keeps all its digits.
        Return Configs.AppPath & CInt(Configs.Numero).ToString("00000") & ".cfg"

    End Function

    ''' <summary>
    ''' Rewrites the whole config file, replacing the value of every line whose key matches
    ''' NomeConfig, ignoring case. The file must already exist, and a key that is not present is not
    ''' added.
    ''' </summary>
    Public Sub SalvaValorConfig(NomeConfig As String, ValorConfig As String)

        Dim nomeArquivoConfigs As String = RetornaNomeArquivoConfigs()
        NomeConfig = NomeConfig.ToLower

        Dim sb As New StringBuilder

        Using sr As New StreamReader(nomeArquivoConfigs, Encoding.Default)
            Dim linha As String
            Dim pos As Integer

            Do While Not sr.EndOfStream

                linha = sr.ReadLine
                pos = linha.IndexOf("="c)

                ' Lines without "=" are not copied into the rewritten file, so saving any setting
                ' removes them.
                If pos > -1 Then

                    If linha.Substring(0, pos).ToLower.Equals(NomeConfig) Then
                        ' Keeps the key's original spelling from the file and changes only the
                        ' value.
                        sb.AppendLine(String.Format("{0}={1}", linha.Substring(0, pos), ValorConfig))
                    Else
                        sb.AppendLine(linha)
                    End If

                End If

            Loop

            sr.Close()
        End Using

        ' The file is opened for overwrite only after reading has finished, because reading and
        ' writing the same path at once would fail.
        Using sw As New StreamWriter(nomeArquivoConfigs, False, Encoding.Default)
            sw.Write(sb.ToString)
            sw.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Returns the value of the first line whose key matches, ignoring case, or an empty string
    ''' when the file or key is missing. With duplicate keys this can differ from
    ''' CarregarConfiguracoesEquipamento, where the last occurrence wins.
    ''' </summary>
    Public Function RetornaValorConfig(NomeConfig As String) As String

        Dim ValorConfig As String = String.Empty

        Dim nomeArquivoConfigs As String = RetornaNomeArquivoConfigs()

        NomeConfig = NomeConfig.ToLower

        If IO.File.Exists(nomeArquivoConfigs) Then

            Using sr As New StreamReader(nomeArquivoConfigs, Encoding.Default)
                Dim linha As String
                Dim pos As Integer

                Do While Not sr.EndOfStream

                    linha = sr.ReadLine
                    pos = linha.IndexOf("="c)

                    If pos > -1 Then

                        If linha.Substring(0, pos).ToLower = NomeConfig Then
                            ValorConfig = linha.Substring(pos + 1)
                            Exit Do
                        End If

                    End If

                Loop

                sr.Close()
            End Using

        End If

        Return ValorConfig
    End Function

    ''' <summary>
    ''' In unattended runs, meaning any automatic flag in Configs is set, the message is logged and
    ''' Ok is returned without showing a dialog. A Yes/No question therefore gets neither answer.
    ''' </summary>
    Public Function Mensagem(ByVal msg As String, ByVal estilo As MsgBoxStyle) As MsgBoxResult

        If Configs.BatidasAutomatico = True Or
            Configs.FuncionariosAutomatico = True Or Configs.DataAutomatico = True Or
            Configs.HorariosAutomatico = True Or Configs.AcionamentosAutomatico = True Then

            GravaLog(msg)
            Return MsgBoxResult.Ok

        Else

            ' NomePersonalizado is used as the dialog title.
            Return MsgBox(msg, estilo, NomePersonalizado)

        End If

    End Function

    ''' <summary>
    ''' Appends a timestamped line to "Log-&lt;suffix&gt;.txt" in the startup folder. The suffix is
    ''' NomePersonalizado with "/" replaced by "-", or the fixed default suffix when it is empty.
    ''' </summary>
    Public Sub GravaLog(ByVal log As String)

        Dim sufixoArquivo As String = NomePersonalizado.Replace("/", "-")
        If sufixoArquivo = String.Empty Then sufixoArquivo = "Prisma"

        ' Uses the same ten-try, 500 ms retry as GravaErro, so a briefly locked file does not lose
        ' the line.
        For i As Integer = 1 To 10

            Try
                Using arquivo As New StreamWriter(Application.StartupPath + "\Log-" &
                                                  sufixoArquivo & ".txt", True, Encoding.Default)

                    ' The timestamp format is fixed and independent of culture, for example
                    ' "05/03/2021 14:07:09".
                    arquivo.WriteLine("{0} - {1}", Now.ToString("dd/MM/yyyy HH:mm:ss"), log)
                    arquivo.Close()

                End Using
                Exit For

            Catch ex As Exception
                System.Threading.Thread.Sleep(500)
            End Try

        Next


    End Sub

    ''' <summary>
    ''' Valida o número do PIS informado.
    ''' Algoritmo:
    ''' Multiplicar cada algarismo pela seguinte seqüência de multiplicadores:
    ''' 3 2 9 8 7 6 5 4 3 2 Somar os produtos obtidos.
    ''' Dividir o resultado por 11 (modulo 11).
    ''' Achar o resto da divisão do item 2 (modulo).
    ''' Subtrair de 11 o valor obtido pelo resto da divisão (item 3).
    ''' Este número é o dígito de controle.
    ''' Caso o número obtido pela subtração acima seja 10 ou 11, o dígito será 0.
    ''' Fonte: http://www.11dinheiro.com.br/pis/
    ''' </summary>
    ''' <param name="NPis">Valor do PIS</param>
    ''' <returns>True - Pis Válido, False - Pis Inválido</returns>
    Public Function ValidaPIS(ByVal NPis As String) As Boolean

        ' The cleaned text is worked with as 12 characters: shorter input is left-padded with
        ' zeros, and longer input is rejected.
        Dim Pis As String = TiraZerosEsquerda(Somente_Numeros(NPis))

        If Pis.Length < 12 Then

            Pis = Pis.PadLeft(12, "0"c)

            ' An input with no significant digit, such as "" or "000", is rejected.
            If TiraZerosEsquerda(Pis) = "" Then Return False

        ElseIf Pis.Length > 12 Then
            Return False
        End If

        ValidaPIS = True

        ' The 12th character is the check digit. The first 11 are weighted 4,3,2,9,8,7,6,5,4,3,2.
        Dim Digito = CInt(Pis.Substring(Pis.Length - 1, 1))
        'Calcula o Quociente
        Dim vQuoc = CInt(Pis.Substring(0, 1)) * 4 +
                    CInt(Pis.Substring(1, 1)) * 3 +
                    CInt(Pis.Substring(2, 1)) * 2 +
                    CInt(Pis.Substring(3, 1)) * 9 +
                    CInt(Pis.Substring(4, 1)) * 8 +
                    CInt(Pis.Substring(5, 1)) * 7 +
                    CInt(Pis.Substring(6, 1)) * 6 +
                    CInt(Pis.Substring(7, 1)) * 5 +
                    CInt(Pis.Substring(8, 1)) * 4 +
                    CInt(Pis.Substring(9, 1)) * 3 +
                    CInt(Pis.Substring(10, 1)) * 2
        'Determina o Resto da Divisao D = Quociente Modulo 11
        Dim VDigito = 11 - (vQuoc Mod 11)

        'Testa o Digito
        If VDigito >= 10 Then VDigito = 0

        ' Worked example: "10000000008" is padded to "010000000008"; the sum is 1*3=3, 11-(3 mod
        ' 11)=8, which matches the last digit, so it is valid. Remainders 0 and 1 give 11 and 10,
        ' which become 0.
        ValidaPIS = VDigito = Digito

    End Function

    ''' <summary>
    ''' Retorna um valor indicando se a string é vazia, ou só contém números [0-9]
    ''' </summary>
    ''' <param name="texto">Texto a ser validado.</param>
    ''' <returns>True se o texto é vazio ou não contém quaisquer caractéres que não são dígitos, false do contrário.</returns>
    ''' <remarks></remarks>
    Public Function VazioOuSoNumeros(texto As String) As Boolean

        ' Empty text never enters the loop, so it counts as "only digits". Char.IsDigit also
        ' accepts Unicode decimal digits outside 0-9.
        Dim temNaoDigito As Boolean = False

        For Each ch As Char In texto
            If Char.IsDigit(ch) = False Then
                temNaoDigito = True
                Exit For
            End If
        Next

        Return Not temNaoDigito

    End Function

    ''' <summary>
    ''' Valida um cnpj.
    ''' </summary>
    ''' <param name="cnpj">CNPJ a ser validado.</param>
    ''' <returns>True se é um CNPJ válido, false do contrário.</returns>
    Public Function ValidarCnpj(cnpj As String) As Boolean

        cnpj = Somente_Numeros(cnpj)

        If String.IsNullOrEmpty(cnpj) Then Return False

        ' Only exactly 14 digits are accepted, after everything that is not a digit has been
        ' removed.
        If cnpj.Length <> 14 Then Return False

        'Rejeita CNPJ com todos os digitos iguais
        If Enumerable.All(cnpj.ToCharArray(), Function(x) x = cnpj(0)) Then Return False

        Dim soma As Integer = 0
        Dim resto As Integer
        Dim digito As String
        ' The first 12 digits are the base. The two check digits are computed one after the other;
        ' the second one includes the first.
        Dim tempCnpj As String = cnpj.Substring(0, 12)

        'Calcula primeiro digito
        Dim multiplicador1() As Integer = {5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}

        For i As Integer = 0 To 11
            soma += CInt(tempCnpj(i).ToString()) * multiplicador1(i)
        Next

        resto = (soma Mod 11)
        ' A remainder of 0 or 1 gives check digit 0; any other remainder r gives 11-r.
        If resto < 2 Then
            resto = 0
        Else
            resto = 11 - resto
        End If

        digito = resto.ToString()
        tempCnpj = tempCnpj & digito
        soma = 0
        Dim multiplicador2() As Integer = {6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2}

        'Calcula segundo digito
        For i As Integer = 0 To 12
            soma += CInt(tempCnpj(i).ToString()) * multiplicador2(i)
        Next

        resto = (soma Mod 11)
        If resto < 2 Then
            resto = 0
        Else
            resto = 11 - resto
        End If

        ' Worked example: base "000000000001" gives sum 2, so the first digit is 9. The second
        ' pass gives 3+18=21, 21 mod 11=10, so the second digit is 1. "00000000000191" is
        ' therefore valid.
        Return cnpj.EndsWith(digito & resto.ToString())

    End Function

    ''' <summary>
    ''' Valida um código CEI.
    ''' </summary>
    ''' <param name="cei">Código a ser validado.</param>
    ''' <returns>True se é um código válido, false do contrário.</returns>
    Public Function CeiValido(cei As String) As Boolean

        ' Only exactly 12 digits are accepted after cleaning, and the 12th digit is the check
        ' digit.
        cei = Somente_Numeros(cei)

        If String.IsNullOrEmpty(cei) Then Return False

        If cei.Length <> 12 Then Return False

        If VazioOuSoNumeros(cei) = False Then Return False

        ' The weights are 7,4,1,8,5,2,1,6,3,7,4. Their total is 48, so the sum is at most 432,
        ' which always fits the three-character format below.
        Dim soma As Integer = 0

        soma += (CInt(cei.Substring(0, 1)) * 7)
        soma += (CInt(cei.Substring(1, 1)) * 4)
        soma += (CInt(cei.Substring(2, 1)) * 1)
        soma += (CInt(cei.Substring(3, 1)) * 8)
        soma += (CInt(cei.Substring(4, 1)) * 5)
        soma += (CInt(cei.Substring(5, 1)) * 2)
        soma += (CInt(cei.Substring(6, 1)) * 1)
        soma += (CInt(cei.Substring(7, 1)) * 6)
        soma += (CInt(cei.Substring(8, 1)) * 3)
        soma += (CInt(cei.Substring(9, 1)) * 7)
        soma += (CInt(cei.Substring(10, 1)) * 4)

        Dim digito As Integer = CInt(cei.Substring(11, 1))

        ' Formats the sum as three characters, for example 7 becomes "007".
        Dim resultadoSoma As String = soma.ToString("0##")

        ' Takes the tens digit x and the units digit y of the sum; the hundreds digit is ignored.
        Dim x As Integer = CInt(resultadoSoma.Substring(1, 1))
        Dim y As Integer = CInt(resultadoSoma.Substring(2, 1))

        ' Keeps only the units digit of x+y, for example 9+7=16 gives 6.
        x = CInt((x + y).ToString("0#").Substring(1, 1))

        ' With x = 0 the check digit is 0, not 10.
        Return If(digito = (10 - x) Mod 10, True, False)

    End Function

    ''' <summary>
    ''' Creates a Comunicacao8x set up from the module state and this device's config file, so
    ''' Configs.AppPath and Configs.Numero must be set first.
    ''' </summary>
    Public Function CriaObjetoPrisma() As Comunicacao8x

        Dim objComunicacao8x As New Comunicacao8x

        objComunicacao8x.IndiceMsgGalnelia = "66"

        If ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Prisma Then
            objComunicacao8x.Modelo = Comunicacao8x.ModeloEquipamento.Prisma

        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Galnelia Then
            objComunicacao8x.Modelo = Comunicacao8x.ModeloEquipamento.Galnelia

        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.GalneliaMesaInteligente Then
            objComunicacao8x.Modelo = Comunicacao8x.ModeloEquipamento.GalneliaMesaInteligente

        Else
            objComunicacao8x.Modelo = Comunicacao8x.ModeloEquipamento.GalneliaPrisma
        End If

        objComunicacao8x.UsaPortaria671 = UsaPortaria671

        objComunicacao8x.TipoDeComunicacao = Configs.TipoComu

        ' Marked as scheduled whenever any automatic flag is set; this is the same condition that
        ' Mensagem uses to suppress dialogs.
        objComunicacao8x.EhAgendamento = (Configs.DataAutomatico OrElse Configs.HorariosAutomatico OrElse
                                         Configs.AcionamentosAutomatico OrElse Configs.BatidasAutomatico OrElse Configs.FuncionariosAutomatico)

        objComunicacao8x.CadastroDigitais = New CadastroDigitais 'Digitais do funcionário raiz

        ' A missing or empty "modulobiometrico" gives SemBiometria; any other text goes through
        ' ConverterTipoBiometria(String).
        Dim vModuloBio As String = RetornaValorConfig("modulobiometrico")
        objComunicacao8x.TipoDeBiometria = If(vModuloBio = "", Comunicacao8x.TipoBiometria.SemBiometria,
                                                                ConverterTipoBiometria(vModuloBio))

        ' Logging is turned on only when the stored value is exactly "True".
        objComunicacao8x.GravarLogComunicacao = RetornaValorConfig("gravarlogs").Equals("True")

        Return objComunicacao8x

    End Function

    ''' <summary>
    ''' Maps device biometric codes 1 to 6 to the codes listed in the trailing comments; any other
    ''' code gives 0.
    ''' </summary>
    Public Function ConverterTipoBiometriaEquipamentoSistema(tipoBiometria As Byte) As Byte

        Select Case tipoBiometria
            Case 1 : Return 6 'Morpho
            Case 2 : Return 18 'LCap
            Case 3 : Return 19 'Biosec
            Case 4 : Return 20 'Futronics
            Case 5 : Return 21 '4500
            Case 6 : Return 22 'Suprema
            Case Else : Return 0
        End Select

    End Function

    ''' <summary>
    ''' Keeps letters, digits and whitespace, then folds accented letters with Tira_Acentos.
    ''' Example: "São-Paulo!" becomes "Sao Paulo" without the dash, as "SaoPaulo".
    ''' </summary>
    Public Function RemoverCaracteresEspeciais(texto As String) As String

        Dim builder As New StringBuilder

        For i As Integer = 0 To texto.Length - 1
            If Char.IsLetterOrDigit(texto(i)) OrElse Char.IsWhiteSpace(texto(i)) Then
                builder.Append(texto(i))
            End If
        Next

        Return Tira_Acentos(builder.ToString())

    End Function

    ''' <summary>
    ''' Returns False for the wrong length, for a run of one repeated digit, and for any exception,
    ''' so it never throws.
    ''' </summary>
    Public Function ValidarCPF(cpf As String) As Boolean
        Try

            Dim invalids() As String = {"00000000000", "11111111111", "22222222222",
            "33333333333", "44444444444", "55555555555", "66666666666",
            "77777777777", "88888888888", "99999999999"}

            cpf = Somente_Numeros(cpf)

            If cpf.Length <> 11 OrElse invalids.Contains(cpf) Then
                Return False
            End If

            ' j=0 checks the 10th digit using 9 digits and weights 10..2; j=1 checks the 11th
            ' digit using 10 digits and weights 11..2.
            For j As Integer = 0 To 1
                Dim soma As Integer = 0

                For i As Integer = 0 To 8 + j
                    soma += Val(cpf.Substring(i, 1)) * (10 + j - i)
                Next

                ' Computes 11 minus (soma mod 11) through truncating division. Worked example for
                ' "11144477735": the first sum is 162 and 162 mod 11 = 8, giving 3; the second sum
                ' is 204 and 204 mod 11 = 6, giving 5. Both match.
                Dim digito As Integer = 11 - (soma - (Int(soma / 11) * 11))
                If digito = 10 OrElse digito = 11 Then
                    digito = 0
                End If

                If Not (digito = Val(cpf.Substring(9 + j, 1))) Then
                    Return False
                End If
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a DataTable named after T, with one column per public instance property and one row
    ''' per item. Values are stored in the columns' default String type.
    ''' </summary>
    Public Function ConverterListParaDataTable(Of T)(items As List(Of T)) As DataTable

        Try

            Dim dt As New DataTable(GetType(T).Name)

            Dim props As PropertyInfo() = GetType(T).GetProperties(BindingFlags.[Public] Or BindingFlags.Instance)

            For Each prop As PropertyInfo In props
                dt.Columns.Add(prop.Name)
            Next

            For Each item As T In items
                Dim values As Object() = New Object(props.Length - 1) {}
                For i As Integer = 0 To props.Length - 1
                    values(i) = props(i).GetValue(item, Nothing)
                Next

                ' Values are added in the same order as props, which matches the column order
                ' created above.
                dt.Rows.Add(values)
            Next

            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Replaces each character of the Com table with the character at the same index in Sem.
    ''' Characters outside the table, such as Ê, pass through unchanged.
    ''' </summary>
    Function Tira_Acentos(ByVal Palavra As String) As String
        ' Upper bound 50 gives 51 slots (indexes 0 to 50), so both arrays must stay the same
        ' length and aligned by index.
        Dim Com(50) As Char
        Dim Sem(50) As Char

        Com(0) = "à"c        'à
        Com(1) = "À"c        'À
        Com(2) = "º"c        'º
        Com(3) = "Ã"c        'Ã
        Com(4) = "Â"c        'Â
        Com(5) = "Á"c        'Á
        Com(6) = "Ä"c        'Ä
        Com(7) = "Ç"c        'Ç
        Com(8) = "É"c        'É
        Com(9) = "Í"c        'Í
        Com(10) = "Ñ"c       'Ñ
        Com(11) = "Ì"c       'Ì
        Com(12) = "Ó"c       'Ó
        Com(13) = "Ô"c       'Ô
        Com(14) = "Õ"c       'Õ
        Com(15) = "Ö"c       'Ö
        Com(16) = "Ú"c       'Ú
        Com(17) = "Ü"c       'Ü
        Com(18) = "á"c       'á
        Com(19) = "â"c       'â
        Com(20) = "ñ"c       'ñ
        Com(21) = "ä"c       'ä
        Com(22) = "ç"c       'ç
        Com(23) = "é"c       'é
        Com(24) = "ê"c       'ê
        Com(25) = "ë"c       'ë
        Com(26) = "í"c       'í
        Com(27) = "ó"c       'ó
        Com(28) = "ô"c       'ô
        Com(29) = "õ"c       'õ
        Com(30) = "ö"c       'ö
        Com(31) = "ú"c       'ú
        Com(32) = "ã"c       'ã
        Com(33) = "ª"c       'ª
        Com(34) = "´"c       '´
        Com(35) = "°"c       '°
        Com(36) = "º"c       'º
        Com(37) = "è"c       'è
        Com(38) = "ï"c       'ï
        Com(39) = "ì"c       'ì
        Com(40) = "î"c       'î
        Com(41) = "ò"c       'ò
        Com(42) = "ü"c       'ü
        Com(43) = "ù"c       'ù
        Com(44) = "û"c       'û
        Com(45) = "È"c       'È
        Com(46) = "Ï"c       'Ï
        Com(47) = "Î"c       'Î
        Com(48) = "Ò"c       'Ò
        Com(49) = "Ù"c       'Ù
        Com(50) = "Û"c       'Û

        Sem(0) = "a"c
        Sem(1) = "A"c
        Sem(2) = "o"c
        Sem(3) = "A"c
        Sem(4) = "A"c
        Sem(5) = "A"c
        Sem(6) = "A"c
        Sem(7) = "C"c
        Sem(8) = "E"c
        Sem(9) = "I"c
        Sem(10) = "N"c
        Sem(11) = "I"c
        Sem(12) = "O"c
        Sem(13) = "O"c
        Sem(14) = "O"c
        Sem(15) = "O"c
        Sem(16) = "U"c
        Sem(17) = "U"c
        Sem(18) = "a"c
        Sem(19) = "a"c
        Sem(20) = "n"c
        Sem(21) = "a"c
        Sem(22) = "c"c
        Sem(23) = "e"c
        Sem(24) = "e"c
        Sem(25) = "e"c
        Sem(26) = "i"c
        Sem(27) = "o"c
        Sem(28) = "o"c
        Sem(29) = "o"c
        Sem(30) = "o"c
        Sem(31) = "u"c
        Sem(32) = "a"c
        Sem(33) = "a"c
        Sem(34) = " "c
        Sem(35) = "o"c
        Sem(36) = "o"c
        Sem(37) = "e"c
        Sem(38) = "i"c
        Sem(39) = "i"c
        Sem(40) = "i"c
        Sem(41) = "o"c
        Sem(42) = "u"c
        Sem(43) = "u"c
        Sem(44) = "u"c
        Sem(45) = "E"c
        Sem(46) = "I"c
        Sem(47) = "I"c
        Sem(48) = "O"c
        Sem(49) = "U"c
        Sem(50) = "U"c

        ' Entries with the same source character, such as "º" at 2 and 36, map to the same result.
        ' The acute accent "´" becomes a space.
        For i As Integer = 0 To Com.Length - 1 Step 1

            If Palavra.IndexOf(Com(i)) <> -1 Then
                Palavra = Palavra.Replace(Com(i), Sem(i))
            End If

        Next i

        Return Palavra

    End Function

    ''' <summary>
    ''' Returns the first address of this host whose text is a dotted IPv4 form, so IPv6 addresses
    ''' are skipped. Returns an empty string when there is none or when name resolution fails.
    ''' </summary>
    Public Function RetornarIpLocal() As String

        Dim ip As String = String.Empty

        Try

            Dim hostIps = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())

            For i As Integer = 0 To hostIps.Length - 1

                Dim match = System.Text.RegularExpressions.Regex.Match(hostIps(i).ToString(),
                                                                  "^\b\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}\b$")

                ' The pattern only checks the shape of 1 to 3 digits in four groups; it does not
                ' check the numeric ranges.
                If match.Length <> 0 Then
                    ip = hostIps(i).ToString()
                    Exit For
                End If

            Next

            Return ip

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Reads the online server address from the "IPServidor" row of the configs table, or returns
    ''' an empty string when that row is absent.
    ''' </summary>
    Public Function RetornaIpServidorOnline() As String

        Dim bd As New BancoDeDados
        Dim oConsulta As Secullum.DBA.IDBConnection = bd.RetornaConexao
        Dim sql As String

        sql = "SELECT valor FROM configs WHERE nome = 'IPServidor'"

        Using dtConfigs As DataTable = oConsulta.RetornaTabela(sql, 0)

            If dtConfigs.Rows.Count > 0 Then
                Return dtConfigs.Rows(0)("valor")
            Else
                Return ""
            End If

        End Using

    End Function

    ''' <summary>
    ''' Packs twelve connection fields, one per line, in a fixed order, and Conectar sends this text
    ''' to the online service. The order is therefore part of the contract with the service.
    ''' </summary>
    Public Function BuscarConfiguracaoEquipamento(comunicacao As Comunicacao8x) As String

        Dim configuracaoEquipamento As New StringBuilder

        ' Null strings are written as empty. Booleans and enums are written as their integer
        ' values, for example True as "1".
        configuracaoEquipamento.AppendLine(Configs.Numero)
        configuracaoEquipamento.AppendLine(If(comunicacao.IPRemoto = Nothing, "", comunicacao.IPRemoto))
        configuracaoEquipamento.AppendLine(comunicacao.PortaRemota.ToString())
        configuracaoEquipamento.AppendLine(Convert.ToInt32(comunicacao.DesativarICMP).ToString)
        configuracaoEquipamento.AppendLine(Convert.ToInt32(comunicacao.Modelo).ToString)
        configuracaoEquipamento.AppendLine(If(comunicacao.Usuario = Nothing, "", comunicacao.Usuario))
        configuracaoEquipamento.AppendLine(If(comunicacao.SenhaUsuario = Nothing, "", comunicacao.SenhaUsuario))
        configuracaoEquipamento.AppendLine(Convert.ToInt32(comunicacao.ModoComunicacaoTcp).ToString)
        configuracaoEquipamento.AppendLine(If(comunicacao.IpServidor = Nothing, "", comunicacao.IpServidor))
        configuracaoEquipamento.AppendLine(Convert.ToInt32(comunicacao.TipoDeComunicacao).ToString)
        configuracaoEquipamento.AppendLine(Convert.ToInt32(comunicacao.EhAgendamento).ToString)
        configuracaoEquipamento.AppendLine(Convert.ToInt32(comunicacao.TipoDeBiometria).ToString)

        ' Each line break becomes "\", so the result is a single line that also ends with "\",
        ' because AppendLine adds a break after the last field as well.
        Return configuracaoEquipamento.ToString.Replace(Environment.NewLine, "\")

    End Function

    ''' <summary>
    ''' Connects directly when ComunicarPeloServicoOnline is off. Otherwise it opens a channel to
    ''' the server address stored in the database and asks the service to connect using the packed
    ''' configuration. erroServidorOnline is only ever set to True, so callers must initialise it.
    ''' </summary>
    Public Function Conectar(comunicacao8x As Comunicacao8x, ByRef erroServidorOnline As Boolean) As Comunicacao8x.ResultadoConectar

        If Not ComunicarPeloServicoOnline Then

            Return comunicacao8x.Conectar()

        Else

            ' Built outside the Try block, so a failure while reading the object's fields is not
            ' turned into ErroNaoConectou.
            Dim configuracaoEquipamento As String = BuscarConfiguracaoEquipamento(comunicacao8x)

            Try

                Dim ipServidorOnline As String = RetornaIpServidorOnline()

                ' Replaces ServicoOnline on every online connect. Desconectar and later server
                ' calls use this channel.
                ServicoOnline = ClienteOnline.CriarCanalComunicacaoOnline(ipServidorOnline, Nothing)
                Return ServicoOnline.Conectar(configuracaoEquipamento)

            Catch ex As EndpointNotFoundException

                ' An unreachable endpoint and any other failure both end as ErroNaoConectou; only
                ' the message differs. In unattended runs Mensagem logs the message instead of
                ' showing it.
                erroServidorOnline = True
                Mensagem("Não foi possível conectar com o servidor online", MsgBoxStyle.Critical)
                Return Comunicacao8x.ResultadoConectar.ErroNaoConectou

            Catch ex As Exception

                erroServidorOnline = True
                Mensagem("Houve um erro ao comunicar com o servidor", MsgBoxStyle.Critical)
                Return Comunicacao8x.ResultadoConectar.ErroNaoConectou

            End Try

        End If

    End Function


    ''' <summary>
    ''' Closes whichever path Conectar used. In online mode the service is told which device to
    ''' disconnect using Configs.Numero, and then the local channel is closed.
    ''' </summary>
    Public Sub Desconectar(comunicacao8x As Comunicacao8x)

        ' Communication errors while disconnecting are ignored without logging; every other
        ' exception is written by GravaErro. Nothing is raised to the caller.
        Try

            If ComunicarPeloServicoOnline Then

                ' The null-conditional calls skip the online steps when no channel was ever
                ' created.
                Call ServicoOnline?.Desconectar(Configs.Numero)
                Call ClienteOnline?.FecharCanalComunicacaoOnline()

            Else
                Call comunicacao8x.Desconectar()
            End If

        Catch ex As CommunicationException
        Catch genEx As Exception
            Call GravaErro(genEx)
        End Try

    End Sub

    ''' <summary>
    ''' Runs a call against the online service and turns failures into ErroComunicacao, with the
    ''' flag set and a message shown or logged.
    ''' </summary>
    Public Function ExecutarNoServidor(funcao As Func(Of Comunicacao8x.ResultadoComunicacao),
                                       Optional ByRef erroServidorOnline As Boolean = False) As Comunicacao8x.ResultadoComunicacao

        Try

            erroServidorOnline = False
            ' The flag is reset before the call, so it reflects only this invocation. The
            ' EndpointNotFoundException catch must come before the general one, or the general
            ' catch would take it first.
            Return funcao.Invoke()

        Catch ex As EndpointNotFoundException

            erroServidorOnline = True
            Mensagem("Não foi possível conectar com o servidor online", MsgBoxStyle.Critical)
            Return Comunicacao8x.ResultadoComunicacao.ErroComunicacao

        Catch genEx As Exception

            erroServidorOnline = True
            Mensagem("Houve um erro ao comunicar com o servidor", MsgBoxStyle.Critical)
            Return Comunicacao8x.ResultadoComunicacao.ErroComunicacao

        End Try

    End Function

    ''' <summary>
    ''' Appends a timestamped line to Log-Diversos.txt, with the same ten-try, 500 ms retry as the
    ''' other log writers.
    ''' </summary>
    Public Sub GravarLogDiversos(ByVal Texto As String)

        For i As Integer = 1 To 10

            Try

                ' This constructor takes no encoding argument, so the framework's default UTF-8 is
                ' used, while the other logs in this module use Encoding.Default.
                Dim arquivo As New StreamWriter(Application.StartupPath() & "\Log-Diversos.txt", True)

                arquivo.Write(Now.ToString())
                arquivo.Write(": ")
                arquivo.WriteLine(Texto)

                arquivo.Dispose()
                Exit For

            Catch ex As Exception
                System.Threading.Thread.Sleep(500)
            End Try

        Next

    End Sub

End Module
