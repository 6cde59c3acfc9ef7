Imports System.IO

''' <summary>
''' One batch of off-line punches, appended by Salvar to Batidas\Batidas - dd-MM-yyyy.txt in the service folder.
''' </summary>
Friend Class ArquivoBatidas

    Private linhas As New List(Of String)

    Public Sub InsereRegistro(cracha As String, data As Date, hora As String, equipamento As Integer, saida As Boolean, funcao As Integer)
        linhas.Add(cracha.PadRight(21) & data.ToString("dd/MM/yyyy") & " " & hora & " " & If(saida, "S ", "E ") & equipamento.ToString("000") & " " & funcao.ToString("000"))
    End Sub

    Public Sub Salvar()
        If linhas.Count = 0 Then Exit Sub
        Directory.CreateDirectory(Online.CaminhoAplicacao & "Batidas")
        ' Each equipment saves from its own thread, and the file is one for all of them.
        SyncLock GetType(ArquivoBatidas)
            File.AppendAllLines(Online.CaminhoAplicacao & "Batidas\Batidas - " & Now.ToString("dd-MM-yyyy") & ".txt", linhas, System.Text.Encoding.GetEncoding(1252))
        End SyncLock
        linhas.Clear()
    End Sub

End Class
