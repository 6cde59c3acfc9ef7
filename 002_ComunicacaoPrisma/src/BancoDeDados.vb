' Wraps a pluggable database connection that is chosen from an optional bc_config.ini file in the
' folder above the executable. RetornaConexao reads that file on every call and builds the
' matching connection object, falling back to a local Access file. The SQL helper wrappers and
' CarregaConfig each go through it, so every call opens a fresh connection. Descodifica_BCConfig
' turns numeric-encoded config values back into text.
Imports System.Data
Imports System.Data.OleDb
Imports Galnelia.DBA

Public Class BancoDeDados

    ''' <summary>
    ''' Becomes the parent of the startup folder once the constructor runs, e.g. "C:\App\bin"
    ''' becomes "C:\App\bin\..\".
    ''' </summary>
    Private AppPath As String = Application.StartupPath
    Public Sub New()
        If Not AppPath.EndsWith("\") Then AppPath += "\"
        AppPath += "..\"
    End Sub

    ''' <summary>
    ''' Each wrapper builds a new connection through RetornaConexao, so the config file is reread on
    ''' every call.
    ''' </summary>
    Public Function RetornaTabela(ByVal ComandoSQL As String) As DataTable
        Return RetornaConexao.RetornaTabela(ComandoSQL, 0)
    End Function
    
    Public Function DataSQL(ByVal Data As Date) As String
        Return RetornaConexao.DataSQL(Data)
    End Function

    Public Function BooleanSQL(ByVal Valor As Boolean) As String
        Return RetornaConexao.BooleanSQL(Valor)
    End Function

    Public Function ValorSQL(ByVal Valor As String) As String
        Return RetornaConexao.ValorSQL(Valor)
    End Function

    Public Function AntiSQLIn(ByVal Texto As String) As Boolean
        Return RetornaConexao.AntiSQLIn(Texto)
    End Function

	Public Function RetornaConexao() As Secullum.DBA.IDBConnection
        Dim BD As Secullum.DBA.IDBConnection = Nothing
        If System.IO.File.Exists(AppPath & "bc_config.ini") Then
            Dim TIPO_BANCO As Byte = 0
            Dim SERVIDOR As String = ""
            Dim CONEXAO As String = ""
            Dim NOME_BANCOS As String = "PontoSecullum4"
            Dim PROVEDOR As Boolean

            Using BCCFG As New System.IO.StreamReader(AppPath & "bc_config.ini")
                Do Until BCCFG.EndOfStream = True
                    Dim Linha As String = BCCFG.ReadLine
                    ' Blank lines and lines whose first character is "#" are skipped; each value
                    ' is the trimmed text after the first colon.
                    If Not (Linha.Trim = "" OrElse Linha.Substring(0, 1) = "#") Then
                        If Linha.ToUpper.StartsWith("TIPO_BANCO") Then
                            ' An unrecognised TIPO_BANCO value leaves the previous setting in
                            ' place, which defaults to 0 (Access).
                            If Linha.Substring(Linha.IndexOf(":"c) + 1).ToUpper.Trim = "ACCESS" Then
                                TIPO_BANCO = 0
                            ElseIf Linha.Substring(Linha.IndexOf(":"c) + 1).ToUpper.Trim = "SQL SERVER" Then
                                TIPO_BANCO = 1
                            ElseIf Linha.Substring(Linha.IndexOf(":"c) + 1).ToUpper.Trim = "ORACLE" Then
                                TIPO_BANCO = 2
                            End If
                        ElseIf Linha.ToUpper.StartsWith("SERVIDOR-X") Then
                            SERVIDOR = Descodifica_BCConfig(Linha.Substring(Linha.IndexOf(":"c) + 1).Trim)
                        ElseIf Linha.ToUpper.StartsWith("SERVIDOR") Then
                            SERVIDOR = Linha.Substring(Linha.IndexOf(":"c) + 1).Trim
                        ElseIf Linha.ToUpper.StartsWith("CONEXAO-X") Then
                            CONEXAO = Descodifica_BCConfig(Linha.Substring(Linha.IndexOf(":"c) + 1).Trim)
                        ElseIf Linha.ToUpper.StartsWith("CONEXAO") Then
                            CONEXAO = Linha.Substring(Linha.IndexOf(":"c) + 1).Trim
                        ElseIf Linha.ToUpper.StartsWith("NOME_BANCOS") Then
                            NOME_BANCOS = Linha.Substring(Linha.IndexOf(":"c) + 1).Trim
                        ElseIf Linha.ToUpper.StartsWith("PROVEDOR") AndAlso Linha.Substring(Linha.IndexOf(":"c) + 1).ToUpper.Trim = "MICROSOFT" Then
                            PROVEDOR = True
                        End If
                    End If
                Loop
                If TIPO_BANCO = 0 Then
                    BD = New Secullum.DBA.clsACCESS("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "psec.dat;")
                ElseIf TIPO_BANCO = 1 Then
                    BD = New Secullum.DBA.clsSQLSERVER("Data Source=" & SERVIDOR & ";Initial Catalog=" & NOME_BANCOS & ";" & CONEXAO)
                ElseIf TIPO_BANCO = 2 And PROVEDOR Then
                    BD = New Secullum.DBA.clsMS_ORACLE("Data Source=" & SERVIDOR & ";Unicode=True;" & CONEXAO)
                Else
                    BD = New Secullum.DBA.clsORACLE("Data Source=" & SERVIDOR & ";" & CONEXAO)
                End If
                BCCFG.Close()
            End Using
        Else
            ' Without a config file, the Access database in the parent folder is used.
            BD = New Secullum.DBA.clsACCESS("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "psec.dat;")
        End If
        Return BD
    End Function

    Public Function Descodifica_BCConfig(ByVal xTEXTO As String) As String
        Dim PARTE, RESULTADO As String
        RESULTADO = ""
        ' Reads the text in three-digit groups and subtracts 43 from each; for example, "108"
        ' gives character code 65. A leftover of one or two characters is dropped, empty input
        ' returns "", and a non-numeric group makes CInt throw.
        While Len(xTEXTO) >= 3
            PARTE = Mid(xTEXTO, 1, 3)
            PARTE = (CInt(PARTE) - 43).ToString
            RESULTADO = RESULTADO + Chr(CInt(PARTE))
            xTEXTO = Mid(xTEXTO, 4)
        End While
        Return RESULTADO
    End Function
	
    ''' <summary>
    ''' Matches the name case-insensitively (ucase on Access, upper on SQL Server and Oracle) and returns ""
    ''' when no row matches or the value is null.
    ''' </summary>
    Public Function CarregaConfig(ByVal nome As String) As String
        Dim dt As New DataTable
        Dim parametro As String = ""
        Dim conexao As Secullum.DBA.IDBConnection = RetornaConexao()
        ' Access SQL uses ucase while the other providers use upper, so the function is picked
        ' from the concrete connection type.
        Dim maiusculas As String = If(TypeOf conexao Is Secullum.DBA.clsACCESS, "ucase", "upper")
        ' Doubling single quotes keeps a name containing an apostrophe from ending the string
        ' literal early.
        dt = conexao.RetornaTabela("select valor from configs where " & maiusculas & "(nome) = '" & nome.ToUpper.Replace("'", "''") & "'", 0)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)(0)) Then parametro = dt.Rows(0)(0).ToString
        End If
        dt.Dispose()

        Return parametro
    End Function
End Class
