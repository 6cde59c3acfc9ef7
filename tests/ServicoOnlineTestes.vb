Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' O serviço on-line rodando neste processo (net.tcp em 127.0.0.1), na pasta do programa de teste: o mesmo
''' psec.dat, com IPServidor apontando para cá, e os mesmos dispositivos.
''' </summary>
Public Class ServicoOnlineTestes

    Private Shared Function Inicia(programa As Programa) As Ponto4Online.Online
        ' Sets the default user's short-date pattern to dd/MM/yyyy before the service is created;
        ' the other test class's constructor writes the same registry value.
        Microsoft.Win32.Registry.SetValue("HKEY_USERS\.DEFAULT\Control Panel\International", "sShortDate", "dd/MM/yyyy")
        Environment.SetEnvironmentVariable("DISPOSITIVOS", Path.GetDirectoryName(programa.Dispositivo))
        Directory.CreateDirectory(Path.Combine(programa.Raiz, "Recebidos"))
        ' The service takes the program's Raiz as its root, so it shares psec.dat, Recebidos and
        ' LogComunicacao with the program under test.
        Dim servico As New Ponto4Online.Online(programa.Raiz)
        ' Numa thread própria: o ServiceHost do Mono deixa um TransactionScope na thread que o abre, e ao fechá-lo
        ' o SQLite daquela thread não abre mais.
        Dim inicio As New Thread(AddressOf servico.Iniciar)
        inicio.Start()
        ' Join blocks until Iniciar has returned, so the service has finished starting before it
        ' is handed back; every caller must later call Finalizar.
        inicio.Join()
        Return servico
    End Function

    ''' <summary>
    ''' Reads one configs value straight from psec.dat under Raiz. Rows(0) throws when no row has
    ''' that name, and boolean settings come back as the text "True" or "False".
    ''' </summary>
    Private Shared Function Config(programa As Programa, nome As String) As String
        Dim banco As New Galnelia.DBA.clsACCESS("Data Source=" & Path.Combine(programa.Raiz, "psec.dat"))
        Return banco.RetornaTabela("select valor from configs where nome = '" & nome & "'", 0).Rows(0)("valor")
    End Function

    Private Shared Function LogComunicacao(programa As Programa) As String
        ' Joins the text of every file in the LogComunicacao folder. The order of the files is not
        ' fixed, so only Contains checks on the result make sense.
        Return String.Concat(Directory.GetFiles(Path.Combine(programa.Raiz, "LogComunicacao")).Select(Function(a) File.ReadAllText(a)))
    End Function

    Private Shared Sub GravaMemoria(programa As Programa)
        ' Writes three lines to the device's registros.txt. Each line is the number padded to nine
        ' digits (1 becomes "000000001") followed by the same fixed text, so a full collection
        ' brings back exactly 3 lines.
        File.WriteAllLines(Path.Combine(programa.Dispositivo, "registros.txt"), {1, 2, 3}.Select(Function(n) n.ToString("000000000") & "3150120260800012034567899"))
    End Sub

    <Fact>
    Public Sub IniciaEFinalizaComOsEquipamentosOnLine()
        ' O 1 (Prisma, 18) está on-line no 127.0.0.1; o 2 não.
        CriaBanco("insert into configs (nome, valor) values ('IPServidorManual', 'TRUE'), ('IPServidor', '127.0.0.1')",
                  "insert into equipamentos (id, codigo, tipo, tipo_com, ip, on_line) values (1, 1, 18, 0, '127.0.0.1', 1), (2, 2, 18, 0, '', 0)")
        Dim programa As New Programa("PortaTCP=3000", "ModoTcp=0", "UltimoNSR=0", "TipoRecebimento=0")
        GravaMemoria(programa)

        Dim servico As Ponto4Online.Online = Inicia(programa)
        ' The Finally runs Finalizar even when an assertion fails, so a failing test does not
        ' leave the service running for the next test.
        Try
            Assert.Equal("True", Config(programa, "RodandoOnline"))
            ' O programa fala com o equipamento que o serviço mantém on-line.
            Assert.Contains("Coleta concluída com êxito", programa.Executa("rec 2 1 127.0.0.1 batidas comunicar_servico_online"))
            ' All three lines written by GravaMemoria must arrive in the program's folder through
            ' the service.
            Assert.Equal(3, File.ReadAllLines(Path.Combine(programa.Pasta, "registros.txt")).Length)
        Finally
            servico.Finalizar()
        End Try

        ' Finalizar switches RodandoOnline back to "False" in psec.dat.
        Assert.Equal("False", Config(programa, "RodandoOnline"))
        Dim log As String = LogComunicacao(programa)
        Assert.Contains("Inicia - Equipamento: 1", log)
        Assert.Contains("    1 - Conectado", log)
        Assert.Contains("Finaliza - Equipamento: 1", log)
        ' Equipment 2 has on_line = 0, so the service neither starts nor finishes a connection for
        ' it.
        Assert.DoesNotContain("Equipamento: 2", log)
    End Sub

    <Fact>
    Public Sub EnvERecPeloServicoDaoOMesmoQueDiretoESemServicoAMensagemDoPrograma()
        CriaBanco("insert into configs (nome, valor) values ('IPServidorManual', 'TRUE'), ('IPServidor', '127.0.0.1')")
        Dim cfg() As String = {"PortaTCP=3000", "ModoTcp=0", "UltimoNSR=0", "TipoRecebimento=0"}
        ' Two programs built with the same settings; only online goes through the service, so
        ' their device files can be compared afterwards.
        Dim direto As New Programa(cfg), online As New Programa(cfg)
        GravaMemoria(direto)
        GravaMemoria(online)

        Dim servico As Ponto4Online.Online = Inicia(online)
        Try
            Assert.Contains("Data e hora enviada com êxito", online.Executa("env 2 1 127.0.0.1 data comunicar_servico_online"))
            Assert.Contains("Coleta concluída com êxito", online.Executa("rec 2 1 127.0.0.1 batidas comunicar_servico_online"))
        Finally
            servico.Finalizar()
        End Try
        ' The direct runs start only after the service has been finalized, so they talk to the
        ' device without it.
        direto.Executa("env 2 1 127.0.0.1 data")
        direto.Executa("rec 2 1 127.0.0.1 batidas")

        ' Keeps the first 19 characters of each line, the length of "dd/MM/yyyy HH:mm:ss", and
        ' ignores the rest. Math.Min keeps shorter lines whole instead of letting Substring throw.
        Dim dataHora = Function(p As Programa) File.ReadAllLines(Path.Combine(p.Dispositivo, "datahora.txt")).Select(Function(l) l.Substring(0, Math.Min(l.Length, 19)))
        Assert.Equal(dataHora(direto), dataHora(online))
        Assert.Equal(direto.Le("registros.txt"), online.Le("registros.txt"))
        Assert.Equal(direto.Le("00001.cfg"), online.Le("00001.cfg"))

        ' Sem o serviço no ar.
        Assert.Contains("Não foi possível conectar com o servidor online", online.Executa("rec 2 1 127.0.0.1 batidas comunicar_servico_online"))
    End Sub

End Class
