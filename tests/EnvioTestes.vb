Imports System.IO
Imports Galnelia.Com8x
Imports Xunit

Public Class EnvioTestes
    Inherits TesteNoProcesso

    ''' <summary>Uma linha do fun_sai.txt: nome, PIS, N.Identificador, ação e biometria (ex. "IS"), 2ª referência, CPF.</summary>
    Private Shared Function Linha(nome As String, pis As String, referencia As String, acao As String, Optional referencia2 As String = "", Optional cpf As String = "") As String
        ' Fields are concatenated at fixed widths: name 50, PIS 20, reference 20, the two action
        ' characters unpadded, second reference 20 and CPF 20. PadRight never truncates, so a
        ' value longer than its width shifts every later column, and the action argument must be
        ' exactly two characters.
        Return nome.PadRight(50) & pis.PadRight(20) & referencia.PadRight(20) & acao & referencia2.PadRight(20) & cpf.PadRight(20)
    End Function

    <Fact>
    Public Sub EnvComDataEFuncionariosEnviaSemJanela()
        ' Programa's constructor copies the psec.dat this call leaves, so it has to run first.
        CriaBanco()
        Dim programa As New Programa("PortaTCP=3000", "ModoTcp=0")
        Dim funcionarios As String = Path.Combine(programa.Dispositivo, "funcionarios.txt")
        ' Bruno and Carla are seeded on the device so the run can be seen updating one existing
        ' record and removing another.
        File.WriteAllLines(funcionarios, {"000000000222;;5;Bruno;N", "000000000333;;6;Carla;N"})
        ' The empty string is a blank line in fun_sai.txt. envio_ok.txt ends up with only three
        ' entries, so the blank line is skipped.
        programa.Grava("fun_sai.txt", Linha("Ana", "111", "0012", "IS", "34"), "", Linha("Bruno Souza", "222", "5", "AN"), Linha("Carla", "333", "", "EN"))

        ' Both "data" and "funcionarios" go in one command line, and the log must confirm each
        ' send.
        Dim log As String = programa.Executa("env 2 1 127.0.0.1 data funcionarios")

        Assert.Contains("Data e hora enviada com êxito", log)
        Assert.Contains("Funcionários enviados com êxito", log)
        ' Only the date prefix is compared, because the time written depends on the moment of the
        ' run.
        Assert.StartsWith("DataHora=" & Now.ToString("dd/MM/yyyy"), File.ReadAllText(Path.Combine(programa.Dispositivo, "datahora.txt")))
        ' Bruno's record is renamed in place, Carla's (action EN) is gone, and Ana is appended
        ' last. Her "0012" and "34" become "12}34", and the PIS is zero-padded to 12 digits.
        Assert.Equal({"000000000222;;5;Bruno Souza;N", "000000000111;;12}34;Ana;S"}, File.ReadAllLines(funcionarios))
        ' envio_ok.txt gets the PIS as written in fun_sai.txt, unpadded and in file order.
        Assert.Equal({"111", "222", "333"}, File.ReadAllLines(Path.Combine(programa.Pasta, "envio_ok.txt")))
    End Sub

    <Fact>
    Public Sub FalhasSaoAsMensagensDoPrograma()
        CriaBanco()
        Dim semCfg As New Programa()
        ' With no cfg lines, Programa writes no 00001.cfg, and every command then fails with the
        ' same message.
        Assert.Contains("Arquivo de configurações não encontrado", semCfg.Executa("env 2 1 127.0.0.1 data"))
        Assert.Contains("Arquivo de configurações não encontrado", semCfg.Executa("rec 2 1 127.0.0.1 batidas"))
        ' Horários e acionamentos também são agendamentos: sem janela.
        Assert.Contains("Arquivo de configurações não encontrado", semCfg.Executa("env 2 1 127.0.0.1 horarios"))

        ' Sem ModoTcp no .cfg, o modo é Cliente.
        Dim semEquipamento As New Programa("PortaTCP=3000", "UltimoNSR=0")
        semEquipamento.Grava("fun_sai.txt", Linha("Ana", "111", "12", "IS"))
        ' Deleting the device folder makes the connection fail, and the message is compared with
        ' the one RetornaMensagemResultadoConectar gives for ErroNaoConectou.
        Directory.Delete(semEquipamento.Dispositivo)
        Dim naoConectou As String = RetornaMensagemResultadoConectar(Comunicacao8x.ResultadoConectar.ErroNaoConectou)
        Assert.Contains(naoConectou, semEquipamento.Executa("env 2 1 127.0.0.1 funcionarios"))
        ' A failed send leaves envio_ok.txt missing or empty, and Le returns "" in both cases.
        Assert.Equal("", semEquipamento.Le("envio_ok.txt"))
        Assert.Contains(naoConectou, semEquipamento.Executa("rec 2 1 127.0.0.1 batidas"))

        ' Uma batida da Portaria 671 com o CRC errado: as 5 tentativas falham.
        Directory.CreateDirectory(semEquipamento.Dispositivo)
        ' The device folder is recreated and holds one record whose CRC is wrong.
        File.WriteAllText(Path.Combine(semEquipamento.Dispositivo, "registros.txt"), "0000000013" & "2026-01-15T08:00:00-0300" & "012034567899" & "0000")
        ' The "validarCrc" argument turns on the check that produces ErroAFD.
        Assert.Contains(RetornaMensagemResultadoComunicacao(Comunicacao8x.ResultadoComunicacao.ErroAFD), semEquipamento.Executa("rec 2 1 127.0.0.1 batidas validarCrc"))
        ' FalhaAgendamento.txt sits in Raiz, one level above the program folder. The test expects
        ' exactly these two lines, in this order, after the failed runs above.
        Assert.Equal({"1 - Equipamento desconectado", "1 - Falha ao receber dados"}, File.ReadAllLines(Path.Combine(semEquipamento.Raiz, "FalhaAgendamento.txt")))
        ' A record that fails the CRC check is not saved.
        Assert.Equal("", semEquipamento.Le("registros.txt"))
    End Sub

    <Fact>
    Public Sub Portaria671RecusaCpfInvalidoENIdentificadorVazio()
        Dim pasta As String = PreparaEquipamento("1", "PortaTCP=3000", "ModoTcp=0")
        UsaPortaria671 = True
        ' Ana has a valid CPF. Bruno's CPF "123" is invalid, and Carla has a valid CPF but an
        ' empty reference.
        File.WriteAllLines(pasta & "fun_sai.txt", {Linha("Ana", "111", "12", "IS", "", "529.982.247-25"), Linha("Bruno", "222", "13", "IS", "", "123"), Linha("Carla", "333", "", "IS", "", "11144477735")})

        Using formulario As New frmENVIAR
            formulario.Show()
            Chama(formulario, "EnviarFuncionarios")
            ' Reflection reaches the private rejection window and its table. Each row joined with
            ' ";" reads reference;name;CPF;reason.
            Dim rejeitadas As DataTable = Campo(Campo(formulario, "janela_rejeitados"), "dtREJEITADOS")
            Assert.Equal({"13;Bruno;123;CPF inválido", ";Carla;11144477735;N.Identificador vazio"}, rejeitadas.Rows.Cast(Of DataRow).Select(Function(r) String.Join(";", r.ItemArray)).ToArray)
        End Using

        ' Only Ana reaches the device file, with her CPF in the second field.
        Assert.Equal({"000000000111;529.982.247-25;12;Ana;S"}, File.ReadAllLines(Path.Combine(Dispositivo, "funcionarios.txt")))
        Assert.Equal({"111"}, File.ReadAllLines(pasta & "envio_ok.txt"))
        ' LogDoTeste also deletes the log, so later asserts only see newer messages.
        Assert.Contains("Alguns funcionários possuem CPF inválido ou não possuem Nº Identificador", LogDoTeste())
    End Sub

    <Fact>
    Public Sub EmpresaVaiDoEmpSaiParaOEquipamentoOuParaOArquivo()
        ' With SalvarEnvioTexto=False, the company goes to the device.
        Dim pasta As String = PreparaEquipamento("1", "PortaTCP=3000", "ModoTcp=0", "SalvarEnvioTexto=False")
        ' The fixed widths are name 150, location 200, a one-character flag, document 20 and CEI
        ' 15. This CEI is one that CeiValido rejects, so it is sent as "CEI=".
        Dim empresa As String = "Padaria".PadRight(150) & "Centro".PadRight(200) & "1" & "11.222.333/0001-81".PadRight(20) & "112233445564".PadRight(15)
        File.WriteAllLines(pasta & "emp_sai.txt", {empresa})

        Using formulario As New frmENVIAR
            formulario.Show()
            ' The link handler is called directly, with Nothing for both sender and arguments.
            Chama(formulario, "lnkEMPRESA_LinkClicked", Nothing, Nothing)
            ' Um CEI inválido vai vazio; um documento inválido não chega ao equipamento.
            Assert.Equal({"RazaoSocial=Padaria", "Local=Centro", "CNPJ_CPF=11.222.333/0001-81", "CEI=", "UsaCPF=False"}, File.ReadAllLines(Path.Combine(Dispositivo, "empregador.txt")))
            Assert.Contains("Empresa enviada com êxito", LogDoTeste())

            ' Changing only the last check digit makes the CNPJ invalid, and the send is refused
            ' with a message.
            File.WriteAllLines(pasta & "emp_sai.txt", {empresa.Replace("11.222.333/0001-81", "11.222.333/0001-82")})
            Chama(formulario, "lnkEMPRESA_LinkClicked", Nothing, Nothing)
            Assert.Contains("Cadastre um CNPJ/CPF válido para enviar a empresa.", LogDoTeste())
        End Using

        ' Modo arquivo: os links abrem a escolha da finalidade; o caminho é o que o diálogo devolve.
        SalvaValorConfig("SalvarEnvioTexto", "True")
        File.WriteAllLines(pasta & "emp_sai.txt", {empresa})
        File.WriteAllLines(pasta & "fun_sai.txt", {Linha("Ana", "111", "12", "IS"), Linha("Bruno", "222", "13", "EN")})
        Dim arquivo As String = pasta & "web\"
        Directory.CreateDirectory(arquivo)
        Using formulario As New frmENVIAR
            formulario.Show()
            ' Each link must open the purpose panel. The test hides the panel and puts the path
            ' into caminhoArquivo, as the dialog would, before writing.
            For Each link As String In {"lnkFUNCIONARIOS_LinkClicked", "lnkEMPRESA_LinkClicked"}
                Chama(formulario, link, Nothing, Nothing)
                Assert.True(formulario.pnlFINALIDADE_ARQUIVO.Visible)
                formulario.pnlFINALIDADE_ARQUIVO.Visible = False
                MudaCampo(formulario, "caminhoArquivo", arquivo & Chama(formulario, "RetornaNomeArquivoDados"))
                Chama(formulario, "FazerEnvioDadosParaArquivo")
            Next
        End Using
        Assert.Equal({"I;000000000111;;12;Ana;S", "E;000000000222;;99999999999999999999;0;N"}, File.ReadAllLines(arquivo & "prisma_colaborador.txt"))
        Assert.Equal("RazaoSocial=Padaria", File.ReadAllLines(arquivo & "prisma_empregador.txt")(0))
        ' In file mode, nothing is written to the device folder.
        Assert.False(File.Exists(Path.Combine(Dispositivo, "funcionarios.txt")))
    End Sub

    <Fact>
    Public Sub FunSaiELidoPelasColunas()
        Dim pasta As String = PreparaEquipamento("1")
        ' Bruno's line is built by hand with only 20 trailing spaces, so it is shorter than a full
        ' line. The reader still has to accept it.
        File.WriteAllLines(pasta & "fun_sai.txt", {Linha(" Ana", "12034567899", "0012", "IS", "0034", "529.982.247-25"),
                                                    "Bruno".PadRight(50) & "222".PadRight(20) & "77".PadRight(20) & "AN" & Space(20),
                                                    Linha("Carla", "333", "5", "ES", "9")})

        Using formulario As New frmENVIAR
            ' LerArquivoFuncionarios works without Show.
            Dim lidos As IEnumerable(Of Comunicacao8x.sDadosUsuario) = Chama(formulario, "LerArquivoFuncionarios")
            ' Ana shows the leading space trimmed, the 11-digit PIS padded to 12, and
            ' "0012"/"0034" joined as "12}34" with a count of 2. "AN" means Alterar without
            ' biometrics. For an exclusion, the name becomes "0" and the reference all 9s with a
            ' count of 1, even though Carla had a second reference.
            Assert.Equal({"Ana|012034567899|12}34|2|Incluir|True|529.982.247-25",
                          "Bruno|000000000222|77|1|Alterar|False|",
                          "0|000000000333|99999999999999999999|1|Excluir|True|"},
                         lidos.Select(Function(u) String.Join("|", u.Nome, u.Pis, u.Referencias, u.QuantReferencias, u.Acao, u.VerificaBiometria, u.Cpf)).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub PacotesSeguemOModeloEAConexao()
        PreparaEquipamento("1", "ComunicacaoViaWiFi=False")
        Dim formularios() As Form = {New frmENVIAR, New frmRECEBER, New frmDIGITAIS}
        ' The lambda re-reads the three forms each time, so every assert sees the current model
        ' and connection.
        Dim tamanhos = Function() formularios.Select(Function(f) CInt(Chama(f, "ObterTamanhoDoPacote"))).ToArray

        Assert.Equal({50, 100, 5}, tamanhos())
        ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa
        Assert.Equal({5, 1, 5}, tamanhos())
        ModeloEquipamento = Comunicacao8x.ModeloEquipamento.SuperFacil
        Configs.TipoComu = Comunicacao8x.TipoComunicacao.USB
        Assert.Equal({5, 5, 5}, tamanhos())
        ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Prisma
        Assert.Equal({5, 100, 50}, tamanhos())
        SalvaValorConfig("ComunicacaoViaWiFi", "True")
        ' With WiFi on, every packet size drops to 1.
        Assert.Equal({1, 1, 1}, tamanhos())
    End Sub

End Class
