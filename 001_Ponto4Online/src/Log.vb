' Both methods append text to files under CaminhoAplicacao (imported from Ponto4Online.Online)
' using Windows code page 1252. GravaLog writes a multi-line block for an exception to
' Log-Erros.txt, and GravaLogSimples writes one timestamped line to Log.txt. Each opens and closes
' its file on every call.
Imports Ponto4Online.Online
Imports System.IO
Imports System.Text

Friend Class Log

    Shared Sub GravaLog(ByVal Erro As Exception)
        ' Both methods lock the same Log type object, so concurrent calls within the process write
        ' one after another and do not interleave their lines.
        SyncLock GetType(Log)
            Using Log As New StreamWriter(CaminhoAplicacao + "Log-Erros.txt", True, System.Text.Encoding.GetEncoding(1252))
                Log.WriteLine(StrDup(30, "-"c))
                Log.WriteLine(Now.ToString())
                Log.WriteLine(Erro.Message)
                ' ToString already includes the inner exception chain. Without one, an empty line
                ' is written in its place, so each block has the same number of lines.
                If Erro.InnerException IsNot Nothing Then
                    Log.WriteLine(Erro.ToString())
                Else
                    Log.WriteLine()
                End If
                Log.WriteLine(Erro.Source)
                Log.WriteLine(Erro.StackTrace)
            End Using
        End SyncLock
    End Sub

    Shared Sub GravaLogSimples(ByVal texto As String)
        SyncLock GetType(Log)
            Using Log As New StreamWriter(CaminhoAplicacao + "Log.txt", True, System.Text.Encoding.GetEncoding(1252))
                Log.WriteLine(Now.ToString() + " - " + texto)
            End Using
        End SyncLock
    End Sub

End Class
