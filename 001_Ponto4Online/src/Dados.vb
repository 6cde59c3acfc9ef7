Imports System.IO

''' <summary>
''' The service's database, reached as ComunicacaoPrisma's BancoDeDados reaches it, but from the service
''' folder (Online.CaminhoAplicacao): the one bc_config.ini names there, else Access's psec.dat there.
''' A new connection on every call, so instances made on any thread are independent.
''' </summary>
Friend Class Dados

    ''' <summary>
    ''' Reads bc_config.ini again on every call, so an edit applies to the next connection. Blank
    ''' lines and lines starting with "#" are skipped. A key is matched by prefix in any case, and
    ''' its value is the trimmed text after the first colon: "Servidor: db01" gives "db01", and a
    ''' line with no colon gives the whole line. A later line overrides an earlier one.
    ''' </summary>
    Public Function RetornaConexao() As Galnelia.DBA.IDBConnection
        Dim caminho As String = Online.CaminhoAplicacao
        Dim tipoBanco As String = "ACCESS"
        Dim servidor As String = ""
        Dim conexao As String = ""
        Dim nomeBancos As String = ""
        Dim provedor As Boolean = False

        ' CaminhoAplicacao is joined with no separator, so it must end with one; the Access path
        ' below needs the same.
        If File.Exists(caminho & "bc_config.ini") Then
            For Each linha As String In File.ReadAllLines(caminho & "bc_config.ini")
                If linha.Trim = "" OrElse linha.StartsWith("#") Then Continue For
                Dim valor As String = linha.Substring(linha.IndexOf(":"c) + 1).Trim
                If linha.ToUpper.StartsWith("TIPO_BANCO") Then
                    tipoBanco = valor.ToUpper
                ElseIf linha.ToUpper.StartsWith("SERVIDOR") Then
                    servidor = valor
                ElseIf linha.ToUpper.StartsWith("CONEXAO") Then
                    conexao = valor
                ElseIf linha.ToUpper.StartsWith("NOME_BANCOS") Then
                    nomeBancos = valor
                ElseIf linha.ToUpper.StartsWith("PROVEDOR") Then
                    ' Only the value MICROSOFT, in any case, selects the other Oracle class.
                    provedor = valor.ToUpper = "MICROSOFT"
                End If
            Next
        End If

        ' Only "SQL SERVER" and "ORACLE" select a server. ACCESS, any other value or a missing
        ' file all fall to psec.dat in the service folder.
        If tipoBanco = "SQL SERVER" Then
            Return New Galnelia.DBA.clsSQLSERVER("Data Source=" & servidor & ";Initial Catalog=" & nomeBancos & ";" & conexao)
        ElseIf tipoBanco = "ORACLE" And provedor Then
            Return New Galnelia.DBA.clsMS_ORACLE("Data Source=" & servidor & ";Unicode=True;" & conexao)
        ElseIf tipoBanco = "ORACLE" Then
            Return New Galnelia.DBA.clsORACLE("Data Source=" & servidor & ";" & conexao)
        End If
        Return New Galnelia.DBA.clsACCESS("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & caminho & "psec.dat;")
    End Function

    Public Function RetornaTabela(sql As String, maxLinhas As Integer) As DataTable
        Return RetornaConexao.RetornaTabela(sql, maxLinhas)
    End Function

    Public Function TemRegistros(sql As String, Optional maxLinhas As Integer = 0) As Boolean
        Return RetornaConexao.TemRegistros(sql, maxLinhas)
    End Function

    ''' <summary>
    ''' Asks a fresh connection, so the literal follows whichever database bc_config.ini selects at
    ''' that moment.
    ''' </summary>
    Public Function BooleanSQL(valor As Boolean) As String
        Return RetornaConexao.BooleanSQL(valor)
    End Function

    ''' <summary>
    ''' The value of configs.nome (any case); "" when the row is missing or the value is null.
    ''' </summary>
    Public Function LerConfig(nome As String) As String
        ' Matches in code, not in SQL, so "emailporta" finds EmailPorta; the first match wins.
        ' Each call opens a connection and reads the whole table, and Emails.Enviar makes several
        ' such calls. An empty result for EmailPorta makes its Integer.Parse throw.
        Using dt As DataTable = RetornaTabela("select nome, valor from configs", 0)
            For Each dr As DataRow In dt.Rows
                If dr("nome").ToString.ToUpper = nome.ToUpper Then
                    If IsDBNull(dr("valor")) Then Return ""
                    Return dr("valor").ToString
                End If
            Next
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Updates configs.nome, or inserts it when missing.
    ''' </summary>
    Public Sub SalvarConfig(nome As String, valor As String)
        Dim bd As Galnelia.DBA.IDBConnection = RetornaConexao()
        bd.Inicia_Update("configs")
        bd.Insere_Campo("valor", valor, Galnelia.DBA.TiposCampos.TextoComTam)
        bd.Insere_Where("nome", nome, Galnelia.DBA.TiposCampos.TextoComTam, "=")
        ' A zero result from the update counts as a missing row and leads to an insert. The update
        ' matches nome as the database compares text, whereas LerConfig matches it in any case.
        If bd.Atualiza() = 0 Then
            bd.Inicia_Insert("configs")
            bd.Insere_Campo("nome", nome, Galnelia.DBA.TiposCampos.TextoComTam)
            bd.Insere_Campo("valor", valor, Galnelia.DBA.TiposCampos.TextoComTam)
            bd.Atualiza()
        End If
    End Sub

End Class
