Imports System.IO
Imports Mono.Data.Sqlite

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Pastas e banco de dados dos testes: cada teste trabalha numa pasta temporária, e o psec.dat
''' fica onde BancoDeDados o procura (a pasta acima da do executável).
''' </summary>
Module Ambiente

    Public Function NovaPasta() As String
        Dim pasta As String = Path.Combine(Path.GetTempPath(), "prisma-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(pasta)
        Return pasta
    End Function

    ''' <summary>Aponta a configuração do programa para o equipamento numero, com o .cfg dado.</summary>
    Public Function PreparaEquipamento(numero As String, ParamArray linhasCfg() As String) As String
        Dim pasta As String = NovaPasta() & "\"
        Configs.AppPath = pasta
        Configs.Numero = numero
        If linhasCfg.Length > 0 Then File.WriteAllLines(RetornaNomeArquivoConfigs, linhasCfg, Text.Encoding.Default)
        Return pasta
    End Function

    ''' <summary>Cria um psec.dat vazio a partir do psec.sql e executa os comandos dados, fora da TransactionScope
    ''' que o WCF do Mono deixa na thread que abre um ServiceHost ou cria um canal.</summary>
    Public Sub CriaBanco(ParamArray comandos() As String)
        Dim arquivo As String = Path.Combine(Application.StartupPath, "..", "psec.dat")
        If File.Exists(arquivo) Then File.Delete(arquivo)
        Using conexao As New SqliteConnection("Data Source=" & arquivo & ";Enlist=N")
            conexao.Open()
            Using cmd As SqliteCommand = conexao.CreateCommand
                cmd.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "psec.sql")) & String.Join(";", comandos)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Module
