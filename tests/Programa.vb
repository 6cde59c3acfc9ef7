Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' O executável copiado para uma pasta só sua, com o psec.dat na pasta acima e o equipamento
''' 127.0.0.1 em dispositivos\, rodado como o sistema principal o chama.
''' </summary>
Friend Class Programa

    Public ReadOnly Raiz As String = NovaPasta()
    Public ReadOnly Pasta As String = Path.Combine(Raiz, "app")
    Public ReadOnly Dispositivo As String = Path.Combine(Raiz, "dispositivos", "127.0.0.1")

    ''' <summary>Copia o programa e o psec.dat atual (de CriaBanco); sem linhas, não há .cfg.</summary>
    Public Sub New(ParamArray linhasCfg() As String)
        Directory.CreateDirectory(Pasta)
        Directory.CreateDirectory(Dispositivo)
        For Each arquivo As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            Dim nome As String = Path.GetFileName(arquivo)
            If {"ComunicacaoPrisma.", "Ponto4Online.", "Stubs.", "Mono.", "System."}.Any(Function(p) nome.StartsWith(p)) Then File.Copy(arquivo, Path.Combine(Pasta, nome))
        Next
        File.Copy(Path.Combine(Application.StartupPath, "..", "psec.dat"), Path.Combine(Raiz, "psec.dat"))
        If linhasCfg.Length > 0 Then Grava("00001.cfg", linhasCfg)
    End Sub

    Public Sub Grava(nome As String, ParamArray linhas() As String)
        File.WriteAllLines(Path.Combine(Pasta, nome), linhas)
    End Sub

    ''' <summary>O texto de um arquivo da pasta do programa ("" se não existe).</summary>
    Public Function Le(nome As String) As String
        Dim arquivo As String = Path.Combine(Pasta, nome)
        Return If(File.Exists(arquivo), File.ReadAllText(arquivo), "")
    End Function

    ''' <summary>Roda "ComunicacaoPrisma.exe argumentos" e devolve o log das mensagens.</summary>
    Public Function Executa(argumentos As String) As String
        File.Delete(Path.Combine(Pasta, "Log-Prisma.txt"))
        Dim inicio As New ProcessStartInfo("mono", "ComunicacaoPrisma.exe " & argumentos) With {.WorkingDirectory = Pasta, .UseShellExecute = False}
        inicio.EnvironmentVariables("DISPOSITIVOS") = Path.GetDirectoryName(Dispositivo)
        Using processo As Process = Process.Start(inicio)
            Dim terminou As Boolean = processo.WaitForExit(60000)
            If Not terminou Then processo.Kill()
            Assert.True(terminou, argumentos)
        End Using
        Return Le("Log-Prisma.txt")
    End Function

End Class

''' <summary>Os membros privados dos formulários, chamados como o próprio formulário os chama.</summary>
Friend Module Reflexao

    Private Const Privado As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Public Function Chama(objeto As Object, metodo As String, ParamArray argumentos() As Object) As Object
        Return objeto.GetType.GetMethod(metodo, Privado).Invoke(objeto, argumentos)
    End Function

    Public Function Campo(objeto As Object, nome As String) As Object
        Return objeto.GetType.GetField(nome, Privado).GetValue(objeto)
    End Function

    Public Sub MudaCampo(objeto As Object, nome As String, valor As Object)
        objeto.GetType.GetField(nome, Privado).SetValue(objeto, valor)
    End Sub

    ''' <summary>Log das mensagens dos testes no próprio processo (Mensagem em modo automático).</summary>
    Public Function LogDoTeste() As String
        Dim arquivo As String = Path.Combine(Application.StartupPath, "Log-Prisma.txt")
        Dim texto As String = If(File.Exists(arquivo), File.ReadAllText(arquivo), "")
        File.Delete(arquivo)
        Return texto
    End Function

End Module

''' <summary>
''' Testes de formulários no próprio processo: as mensagens vão para o log (modo automático de
''' batidas, que frmENVIAR, frmDIGITAIS e frmFUNCIONARIO_DIGITAIS não executam ao abrir) e o equipamento
''' 127.0.0.1 por TCP/IP é uma pasta nova. O estado global do programa volta ao fim.
''' </summary>
Public MustInherit Class TesteNoProcesso
    Implements IDisposable

    Private ReadOnly configsAntes As stuCONFIGS = Configs
    Protected ReadOnly Dispositivo As String = Path.Combine(NovaPasta(), "127.0.0.1")

    Public Sub New()
        Directory.CreateDirectory(Dispositivo)
        Environment.SetEnvironmentVariable("DISPOSITIVOS", Path.GetDirectoryName(Dispositivo))
        Configs.IP = "127.0.0.1"
        Configs.TipoComu = Galnelia.Com8x.Comunicacao8x.TipoComunicacao.TCPIP
        Configs.BatidasAutomatico = True
        LogDoTeste()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Configs = configsAntes
        ModeloEquipamento = Galnelia.Com8x.Comunicacao8x.ModeloEquipamento.Prisma
        UsaPortaria671 = False
    End Sub

End Class
