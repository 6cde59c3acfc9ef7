Imports System.IO

''' <summary>
''' Denied accesses, kept in memory as they happen (device threads) and appended by SalvarAcessos to
''' Negados\Negados - dd-MM-yyyy.txt in the service folder.
''' </summary>
Friend Class AcessosNegados

    Private acessos As New List(Of String)

    Public Sub InserirAcesso(matricula As String, data As Date, hora As String, motivo As String, equipamentoId As Integer, saida As Boolean)
        SyncLock acessos
            acessos.Add(matricula.PadRight(21) & data.ToString("dd/MM/yyyy") & " " & hora & " " & If(saida, "S ", "E ") & equipamentoId.ToString("000") & " " & motivo)
        End SyncLock
    End Sub

    Public Sub SalvarAcessos()
        SyncLock acessos
            If acessos.Count = 0 Then Exit Sub
            Directory.CreateDirectory(Online.CaminhoAplicacao & "Negados")
            File.AppendAllLines(Online.CaminhoAplicacao & "Negados\Negados - " & Now.ToString("dd-MM-yyyy") & ".txt", acessos, System.Text.Encoding.GetEncoding(1252))
            acessos.Clear()
        End SyncLock
    End Sub

End Class
