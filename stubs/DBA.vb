' Stand-in for the outside database library Galnelia.DBA (reached as Secullum.DBA too): Access's psec.dat is an SQLite file here; SQL Server and Oracle go through the framework's providers.
Imports System.Data
Imports System.Data.Common

Namespace Galnelia.DBA

    Public Enum TiposCampos
        Inteiro
        TextoComTam
        Binario
        Logico
    End Enum

    Public Interface IDBConnection
        Function RetornaTabela(ByVal SQL As String, ByVal MaxLinhas As Integer) As DataTable
        Function TemRegistros(ByVal SQL As String, ByVal MaxLinhas As Integer) As Boolean
        Function BooleanSQL(ByVal Valor As Boolean) As String
        Function DataSQL(ByVal Data As Date) As String
        Function ValorSQL(ByVal Valor As String) As String
        Function AntiSQLIn(ByVal Texto As String) As Boolean
        Sub Inicia_Insert(ByVal Tabela As String)
        Sub Inicia_Update(ByVal Tabela As String)
        Sub Inicia_Delete(ByVal Tabela As String)
        Sub Insere_Campo(ByVal Campo As String, ByVal Valor As Object, ByVal Tipo As TiposCampos)
        Sub Insere_Where(ByVal Campo As String, ByVal Valor As Object, ByVal Tipo As TiposCampos, ByVal Operador As String)
        Function Atualiza() As Integer
    End Interface

    ''' <summary>
    ''' The layer over any ADO.NET provider: one connection per operation, builder values as parameters.
    ''' </summary>
    Public MustInherit Class clsCONEXAO
        Implements IDBConnection

        Private ReadOnly Fabrica As DbProviderFactory
        Private ReadOnly StringConexao As String
        Protected Prefixo As String = "@"

        ' In the order of TiposCampos; Logico goes as 0/1.
        Private Shared ReadOnly TiposDb() As DbType = {DbType.Int32, DbType.String, DbType.Binary, DbType.Int16}
        Private Comando, Tabela As String
        Private Campos As New List(Of String)
        Private Valores As New List(Of String)
        Private Wheres As New List(Of String)
        Private Parametros As New List(Of DbParameter)

        Protected Sub New(ByVal Fabrica As DbProviderFactory, ByVal StringConexao As String)
            Me.Fabrica = Fabrica
            Me.StringConexao = StringConexao
        End Sub

        Private Function AbreConexao() As DbConnection
            Dim cn As DbConnection = Fabrica.CreateConnection
            cn.ConnectionString = StringConexao
            cn.Open()
            Return cn
        End Function

        ''' <summary>
        ''' MaxLinhas 0 = all rows. A statement that returns no rows (DELETE...) runs and gives an empty table.
        ''' </summary>
        Public Function RetornaTabela(ByVal SQL As String, ByVal MaxLinhas As Integer) As DataTable Implements IDBConnection.RetornaTabela
            Dim dt As New DataTable
            Using cn As DbConnection = AbreConexao(), cmd As DbCommand = cn.CreateCommand, da As DbDataAdapter = Fabrica.CreateDataAdapter
                cmd.CommandText = SQL
                da.SelectCommand = cmd
                da.Fill(0, MaxLinhas, dt)
            End Using
            Return dt
        End Function

        Public Function TemRegistros(ByVal SQL As String, ByVal MaxLinhas As Integer) As Boolean Implements IDBConnection.TemRegistros
            Using dt As DataTable = RetornaTabela(SQL, MaxLinhas)
                Return dt.Rows.Count > 0
            End Using
        End Function

        Public Function BooleanSQL(ByVal Valor As Boolean) As String Implements IDBConnection.BooleanSQL
            Return If(Valor, "1", "0")
        End Function

        Public Overridable Function DataSQL(ByVal Data As Date) As String Implements IDBConnection.DataSQL
            Return "'" & Data.ToString("yyyy-MM-dd HH:mm:ss") & "'"
        End Function

        Public Function ValorSQL(ByVal Valor As String) As String Implements IDBConnection.ValorSQL
            Return "'" & Valor.Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' True when the text holds something that could end a quoted SQL value (', ; or --).
        ''' </summary>
        Public Function AntiSQLIn(ByVal Texto As String) As Boolean Implements IDBConnection.AntiSQLIn
            Return Texto.Contains("'") OrElse Texto.Contains(";") OrElse Texto.Contains("--")
        End Function

        Public Sub Inicia_Insert(ByVal Tabela As String) Implements IDBConnection.Inicia_Insert
            Inicia("INSERT", Tabela)
        End Sub

        Public Sub Inicia_Update(ByVal Tabela As String) Implements IDBConnection.Inicia_Update
            Inicia("UPDATE", Tabela)
        End Sub

        Public Sub Inicia_Delete(ByVal Tabela As String) Implements IDBConnection.Inicia_Delete
            Inicia("DELETE", Tabela)
        End Sub

        Private Sub Inicia(ByVal Comando As String, ByVal Tabela As String)
            Me.Comando = Comando
            Me.Tabela = Tabela
            Campos.Clear()
            Valores.Clear()
            Wheres.Clear()
            Parametros.Clear()
        End Sub

        Private Function NovoParametro(ByVal Valor As Object, ByVal Tipo As TiposCampos) As String
            Dim p As DbParameter = Fabrica.CreateParameter
            p.ParameterName = Prefixo & "p" & Parametros.Count
            p.DbType = TiposDb(Tipo)
            p.Value = Valor
            Parametros.Add(p)
            Return p.ParameterName
        End Function

        Public Sub Insere_Campo(ByVal Campo As String, ByVal Valor As Object, ByVal Tipo As TiposCampos) Implements IDBConnection.Insere_Campo
            Campos.Add(Campo)
            Valores.Add(NovoParametro(Valor, Tipo))
        End Sub

        Public Sub Insere_Where(ByVal Campo As String, ByVal Valor As Object, ByVal Tipo As TiposCampos, ByVal Operador As String) Implements IDBConnection.Insere_Where
            Wheres.Add(Campo & " " & Operador & " " & NovoParametro(Valor, Tipo))
        End Sub

        ''' <summary>
        ''' Runs the statement built since Inicia_* and returns the number of rows affected.
        ''' </summary>
        Public Function Atualiza() As Integer Implements IDBConnection.Atualiza
            Dim SQL As String
            If Comando = "INSERT" Then
                SQL = "INSERT INTO " & Tabela & " (" & String.Join(", ", Campos) & ") VALUES (" & String.Join(", ", Valores) & ")"
            ElseIf Comando = "UPDATE" Then
                SQL = "UPDATE " & Tabela & " SET " & String.Join(", ", Campos.Zip(Valores, Function(c, v) c & " = " & v))
            Else
                SQL = "DELETE FROM " & Tabela
            End If
            If Wheres.Count > 0 Then SQL &= " WHERE " & String.Join(" AND ", Wheres)

            Using cn As DbConnection = AbreConexao(), cmd As DbCommand = cn.CreateCommand
                cmd.CommandText = SQL
                cmd.Parameters.AddRange(Parametros.ToArray)
                Return cmd.ExecuteNonQuery
            End Using
        End Function
    End Class

    ''' <summary>
    ''' Access: the file named in the Jet connection string (Data Source=...psec.dat) is opened as an SQLite database.
    ''' </summary>
    Public Class clsACCESS
        Inherits clsCONEXAO

        Shared Sub New()
            Mono.Data.Sqlite.SqliteFunction.RegisterFunction(GetType(FuncaoUCase))
        End Sub

        Public Sub New(ByVal StringConexao As String)
            MyBase.New(Mono.Data.Sqlite.SqliteFactory.Instance, "Data Source=" & ArquivoJet(StringConexao) & ";FailIfMissing=True;Enlist=N")
        End Sub

        Private Shared Function ArquivoJet(ByVal StringConexao As String) As String
            Dim b As New DbConnectionStringBuilder With {.ConnectionString = StringConexao}
            Return CStr(b("Data Source")).Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' Access's UCase(texto), given to SQLite on every connection.
        ''' </summary>
        <Mono.Data.Sqlite.SqliteFunction(Name:="ucase", Arguments:=1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
        Private Class FuncaoUCase
            Inherits Mono.Data.Sqlite.SqliteFunction

            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(0)) Then Return args(0)
                Return args(0).ToString.ToUpper
            End Function
        End Class
    End Class

    Public Class clsSQLSERVER
        Inherits clsCONEXAO

        Public Sub New(ByVal StringConexao As String)
            MyBase.New(System.Data.SqlClient.SqlClientFactory.Instance, StringConexao)
        End Sub
    End Class

    Public Class clsMS_ORACLE
        Inherits clsCONEXAO

        Public Sub New(ByVal StringConexao As String)
            MyBase.New(System.Data.OracleClient.OracleClientFactory.Instance, StringConexao)
            Prefixo = ":"
        End Sub

        Public Overrides Function DataSQL(ByVal Data As Date) As String
            Return "TO_DATE('" & Data.ToString("yyyy-MM-dd HH:mm:ss") & "', 'YYYY-MM-DD HH24:MI:SS')"
        End Function
    End Class

    Public Class clsORACLE
        Inherits clsMS_ORACLE

        Public Sub New(ByVal StringConexao As String)
            MyBase.New(StringConexao)
        End Sub
    End Class

End Namespace
