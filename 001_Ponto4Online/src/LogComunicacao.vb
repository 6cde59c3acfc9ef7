' Appends communication records to a per-instance text file in a LogComunicacao subfolder of
' CaminhoAplicacao, creating the folder when the instance is built. The first SalvarLinha prefixes
' each line with a timestamp and an IN, OUT or EVT tag. The second formats a record's fields into
' fixed-width columns and writes it through the first as received data. Writes across all
' instances share one type lock.
Imports Ponto4Online.Online
Imports System.IO

Public Class LogComunicacao

    Private nome_arquivo As String

    Sub New()
        SyncLock GetType(LogComunicacao)
            If Not System.IO.Directory.Exists(CaminhoAplicacao + "LogComunicacao\") Then
                System.IO.Directory.CreateDirectory(CaminhoAplicacao + "LogComunicacao\")
            End If
        End SyncLock

        ' The name is fixed at construction, so every line from this instance goes to the same
        ' file, even after that minute has passed. Two instances created within the same minute
        ' share one file.
        nome_arquivo = "log-comu " + Now.ToString("dd-MM-yyyy HH-mm") + ".txt"
    End Sub

    Enum TipoRegistro As Integer
        Recebidos
        Enviados
        Evento
    End Enum

    Sub SalvarLinha(ByVal tipo As TipoRegistro, ByVal dados As String)
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder

        sb.Append(Now.ToString("dd/MM/yyyy HH:mm:ss"))

        ' A value outside the three members adds no tag, leaving the text directly after the
        ' timestamp.
        Select Case tipo
            Case TipoRegistro.Recebidos
                sb.Append(" - IN  > ")
            Case TipoRegistro.Enviados
                sb.Append(" - OUT > ")
            Case TipoRegistro.Evento
                sb.Append(" - EVT > ")
        End Select

        sb.Append(dados)

        SyncLock GetType(LogComunicacao)
            Using Log As New StreamWriter(CaminhoAplicacao + "LogComunicacao\" + Me.nome_arquivo, True, System.Text.Encoding.GetEncoding(1252))
                Log.WriteLine(sb)
                Log.Close()
            End Using
        End SyncLock
    End Sub

    Sub SalvarLinha(ByVal n_identificador As String, ByVal data As Date, ByVal hora As String, ByVal equipamento As Byte, ByVal master As Boolean, ByVal funcao As Byte, ByVal negado As Boolean, ByVal saida As Boolean, ByVal confirmado As Boolean)
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim caracter As Char

        ' The identifier is left-padded to 20 characters: "123" becomes 17 zeros followed by
        ' "123", and non-numeric text is padded with spaces. It must be at most 20 characters
        ' long, or the padding count becomes negative.
        If IsNumeric(n_identificador) Then
            caracter = "0"c
        Else
            caracter = " "c
        End If

        sb.Append(StrDup(20 - n_identificador.Length, caracter))
        sb.Append(n_identificador)
        sb.Append(" "c)
        sb.Append(data.ToString("dd/MM/yyyy"))
        sb.Append(" "c)
        sb.Append(hora)
        sb.Append(" "c)

        If saida Then
            sb.Append("S ")
        Else
            sb.Append("E ")
        End If

        ' For example, equipment 7 is written as "007".
        sb.Append(equipamento.ToString("000"))
        sb.Append(" "c)

        ' A value of 255 writes four spaces in place of three digits plus the separator, which
        ' keeps the later columns aligned.
        If funcao = 255 Then
            sb.Append(StrDup(4, " "c))
        Else
            sb.Append(funcao.ToString("000"))
            sb.Append(" "c)
        End If

        If master Then
            sb.Append("1 ")
        Else
            sb.Append("0 ")
        End If

        If negado Then
            sb.Append("N ")
        Else
            sb.Append("L ")
        End If

        If confirmado Then
            sb.Append("1")
        Else
            sb.Append("0")
        End If

        Me.SalvarLinha(TipoRegistro.Recebidos, sb.ToString)
    End Sub

End Class
