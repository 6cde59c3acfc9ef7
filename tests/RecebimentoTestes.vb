Imports System.IO
Imports Galnelia.Com8x
Imports Xunit

Public Class RecebimentoTestes
    Inherits TesteNoProcesso

    ''' <summary>Um registro AFD de 34 caracteres: NSR, tipo, data, hora e PIS.</summary>
    Private Shared Function Registro(nsr As Integer, Optional tipo As String = "3") As String
        Return nsr.ToString("000000000") & tipo & "150120260800012034567899"
    End Function

    Private Shared Sub GravaMemoria(programa As Programa, ParamArray nsrs() As Integer)
        File.AppendAllLines(Path.Combine(programa.Dispositivo, "registros.txt"), nsrs.Select(Function(n) Registro(n, If(n = 2, "2", "3"))))
    End Sub

    Private Shared Function Recebidos(programa As Programa) As Integer()
        Return File.ReadAllLines(Path.Combine(programa.Pasta, "registros.txt")).Select(Function(l) CInt(l.Substring(0, 9))).ToArray
    End Function

    <Fact>
    Public Sub RecComBatidasColetaEmPacotesEContinuaDoUltimoNsr()
        CriaBanco()
        Dim programa As New Programa("PortaTCP=3000", "ModoTcp=0", "UltimoNSR=0", "TipoRecebimento=0")
        GravaMemoria(programa, Enumerable.Range(1, 150).ToArray)

        ' Dois pacotes de 100; o registro 2 não é batida (tipo 2) e fica no equipamento.
        Assert.Contains("Coleta concluída com êxito", programa.Executa("rec 2 1 127.0.0.1 batidas"))
        Assert.Equal(Enumerable.Range(1, 150).Where(Function(n) n <> 2), Recebidos(programa))
        Assert.Contains("UltimoNSR=150", programa.Le("00001.cfg"))

        GravaMemoria(programa, 151, 152)
        programa.Executa("rec 2 1 127.0.0.1 batidas")
        Assert.Equal(Enumerable.Range(1, 152).Where(Function(n) n <> 2), Recebidos(programa))
        Assert.Contains("UltimoNSR=152", programa.Le("00001.cfg"))
    End Sub

    <Fact>
    Public Sub ModosAlternativaEEnderecoGuardamAPosicao()
        CriaBanco()
        Dim programa As New Programa("PortaTCP=3000", "ModoTcp=0", "UltimoNSR=3", "TipoRecebimento=1", "UltimoEnderecoMemoria=0")
        GravaMemoria(programa, 1, 2, 3, 10, 500)

        ' Alternativa: o primeiro pacote são os registros seguintes ao último coletado, pulando os buracos de NSR.
        Assert.Contains("Coleta concluída com êxito", programa.Executa("rec 2 1 127.0.0.1 batidas"))
        Assert.Equal({10, 500}, Recebidos(programa))
        Assert.Contains("UltimoNSR=500", programa.Le("00001.cfg"))

        ' Endereço: um registro por endereço de memória, de tipo qualquer; a posição vai para o .cfg.
        programa.Grava("00001.cfg", "PortaTCP=3000", "ModoTcp=0", "UltimoNSR=0", "TipoRecebimento=2", "UltimoEnderecoMemoria=0")
        File.Delete(Path.Combine(programa.Pasta, "registros.txt"))
        Assert.Contains("Coleta concluída com êxito", programa.Executa("rec 2 1 127.0.0.1 batidas"))
        Assert.Equal({1, 2, 3, 10, 500}, Recebidos(programa))
        Assert.Contains("UltimoEnderecoMemoria=" & 5 * 38, programa.Le("00001.cfg"))

        ' Sem "batidas" a coleta roda com a janela, numa thread ("data" só leva as mensagens ao log).
        GravaMemoria(programa, 501)
        Assert.Contains("Coleta concluída com êxito", programa.Executa("rec 2 1 127.0.0.1 data"))
        Assert.Equal({1, 2, 3, 10, 500, 501}, Recebidos(programa))
        Assert.Contains("UltimoNSR=501", programa.Le("00001.cfg"))
    End Sub

    <Fact>
    Public Sub HexaPedeDeNovoOPacoteQueNaoPassaDoUltimoNsr()
        Dim pasta As String = PreparaEquipamento("1", "ComunicacaoViaWiFi=False")
        ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa

        Using formulario As New frmRECEBER
            Dim total As Integer
            Dim adiciona = Sub(nsr As Integer) Chama(formulario, "AdicionarRegistrosLidos", Registro(nsr) & vbCrLf, total)
            MudaCampo(formulario, "_ultimoRegistroLido", 9)

            adiciona(10)
            ' Cinco vezes o mesmo NSR: recusado, a posição fica e o pedido se repete.
            For i As Integer = 1 To 5
                adiciona(10)
                Assert.Equal(10, Campo(formulario, "_ultimoRegistroLido"))
            Next
            Assert.False(File.Exists(pasta & "log-coleta.txt"))

            ' Na sexta é aceito, com o aviso no log da coleta; um NSR maior é aceito de pronto.
            adiciona(10)
            adiciona(11)
            Assert.Equal(12, Campo(formulario, "_ultimoRegistroLido"))
            Assert.Equal(3, Campo(formulario, "_registros").ToString.Split(vbCr).Length - 1)
            Assert.Contains("Erro na coleta do equipamento: [1] Pode haver incoerência em marcações a partir do NSR: [10]", File.ReadAllText(pasta & "log-coleta.txt"))
        End Using
    End Sub

End Class
